Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.Core
Imports sxcad.Templates

Namespace Shop_Tuong
Partial Public Module WallEngine

#Region "LAT TAG"

    ' Marker XData dung chung cho cac block ghi chu.

    ''' <summary>
    ''' Tao lai 1 block Tag o cung vi tri, voi huong ke tiep cua huong goc.
    ''' Chep gia tri cac attribute va XData tu block goc sang block moi,
    ''' roi xoa block goc va tra ve block moi.
    ''' </summary>
    Private Function LatTagCore(db As Database, tr As Transaction, ms As BlockTableRecord, id As ObjectId) As ObjectId
        Dim br = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
        If br Is Nothing Then Return ObjectId.Null

        ' Huong goc cua tag.
        Dim huong = HuongCuaTag(tr, br)
        ' A negative direction means HuongCuaTag found none, and the tag is left as it is.
        If huong < 0 Then Return ObjectId.Null

        ' Luu du lieu can chep truoc khi xoa block goc.
        Dim xd As ResultBuffer = br.XData
        ' Tags are trimmed and matched ignoring case. If the old block has the same tag twice, the
        ' last value wins.
        Dim attVals As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each attId As ObjectId In br.AttributeCollection
            Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
            If ar IsNot Nothing Then attVals(ar.Tag.Trim()) = ar.TextString
        Next
        Dim pos = br.Position
        Dim hs = br.ScaleFactors.X
        Dim lid = br.LayerId

        ' Huong moi = huong ke tiep cua huong goc.
        Dim hMoi = (huong + 1) Mod 4
        Dim btrThuNho = DamNorlazoBlockGhiChu(db, tr, hMoi)

        ' Tao block moi tai cung vi tri.
        Dim thuNho As New BlockReference(pos, btrThuNho)
        thuNho.LayerId = lid
        ' The scale is uniform and taken from X only. It never goes below 1, so 0.5 becomes 1.
        thuNho.ScaleFactors = New Scale3d(Math.Max(1.0, hs))
        ms.AppendEntity(thuNho)
        tr.AddNewlyCreatedDBObject(thuNho, True)

        ' Chep gia tri attribute tu block goc.
        Dim btr = DirectCast(tr.GetObject(btrThuNho, OpenMode.ForRead), BlockTableRecord)
        For Each id2 As ObjectId In btr
            Dim att = TryCast(tr.GetObject(id2, OpenMode.ForRead), AttributeDefinition)
            If att Is Nothing OrElse att.Constant Then Continue For
            Dim ar = New AttributeReference()
            ar.SetAttributeFromBlock(att, thuNho.BlockTransform)
            Dim v As String = Nothing
            ' Tags missing on the old block keep the definition's default text.
            If attVals.TryGetValue(att.Tag.Trim(), v) Then ar.TextString = v
            thuNho.AttributeCollection.AppendAttribute(ar)
            tr.AddNewlyCreatedDBObject(ar, True)
        Next

        ' Chep XData, xoa block goc, roi tra ve block moi.
        If xd IsNot Nothing Then thuNho.XData = xd
        ' br was opened ForRead, so it must be upgraded before Erase.
        br.UpgradeOpen()
        br.Erase()
        Return thuNho.ObjectId
    End Function

#End Region

#Region "TAG THU NHO"

    Private Function GiaTriHCua(op As WallOpening) As String
        ' A sill above 0.5 is appended. Height 2100 with sill 900 gives "2100(+900)". CInt rounds
        ' half to even.
        If op.SillHeight > 0.5 Then
            Return CStr(CInt(op.DoorHeight)) & "(+" & CStr(CInt(op.SillHeight)) & ")"
        End If
        Return CStr(CInt(op.DoorHeight))
    End Function

    Friend Function CoCuaId(data As WallData, oid As String) As Boolean
        For Each op In data.Openings
            ' The comparison ignores case and uses the effective id.
            If String.Equals(op.IdHieuLuc(), oid, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Dong bo cac tag cua theo centerline (ParentHandle). Moi tag gan
    ''' dung 1 cua (key Id|HieuLuc, doc tu marker thu 3). Cua nao van con
    ''' thi cap nhat W/H/B tai cho; tag khong con cua thi xoa; cua moi
    ''' chua co tag thi sinh moi.
    ''' </summary>
    Private Sub DongBoTagCua(db As Database, tr As Transaction,
                             center As Polyline, data As WallData,
                             parentHandle As String)
        Dim s = WallSettings.Current
        Dim ms = GetModelSpace(db, tr, OpenMode.ForWrite)

        ' Thu thap cac tag cua hien co cua centerline nay.
        Dim hienCo As New Dictionary(Of String, BlockReference)()
        Dim cuaLoi As New List(Of ObjectId)()
        For Each id As ObjectId In ms
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Continue For
            Dim xd = ent.GetXDataForApplication(s.AppName)
            If xd Is Nothing Then Continue For
            Dim kind As String = Nothing, ph As String = Nothing
            ReadMarkers(xd, kind, ph)
            If kind <> MARK_OPTAG Then Continue For

            ' Ma cua cua tag.
            Dim oidT As String = DocMarkerThu3(xd)
            ' Tag thuoc dung centerline, hoac tag mo coi nam gan centerline
            ' ma ma cua van con trong du lieu tuong.
            Dim chua As Boolean = False
            ' Tags of this centerline lying more than 5500 from it are skipped, and left untouched
            ' rather than erased.
            If ph = parentHandle Then
                If Not GanTimGoc(center, ent, 5500.0) Then Continue For
            ElseIf GanTimGoc(center, ent, 5500.0) AndAlso
                   VoMoCoi(db, tr, ent, ph) AndAlso
                   oidT.Length > 0 AndAlso CoCuaId(data, oidT) Then
                chua = True
            Else
                Continue For
            End If

            Dim bref = TryCast(ent, BlockReference)
            ' A block with a non-empty opening id claims that id. A non-block, a tag with an empty
            ' id, or a second tag with the same id goes to cuaLoi and is erased after the sync.
            If Not (bref IsNot Nothing AndAlso oidT.Length <> 0) OrElse hienCo.ContainsKey(oidT) Then
                cuaLoi.Add(id)               ' khong hop le hoac trung ma -> xoa
            Else
                If chua Then
                    ' Gan lai marker ve centerline hien tai.
                    Try
                        ' The tag was opened ForRead. If re-marking fails, the tag is still kept
                        ' and updated.
                        ent.UpgradeOpen()
                        ent.XData = MakeMarkerXData(s.AppName, MARK_OPTAG,
                                                    parentHandle, oidT)
                    Catch
                    End Try
                End If
                hienCo(oidT) = bref
            End If
        Next

        Dim layer = LayerHelper.EnsureLayer(db, tr, s.TagDoorLayer, s.TagDoorColor)
        Dim tong = center.Length

        ' Dong bo theo thu tu cua.
        For Each op In data.Openings
            Dim oid = op.IdHieuLuc()
            ' A blank name falls back to LoaiCua.
            Dim nhan = If(op.Name.Trim().Length > 0, op.Name.Trim(), op.LoaiCua)

            Dim br As BlockReference = Nothing
            If hienCo.TryGetValue(oid, br) Then
                For Each attId As ObjectId In br.AttributeCollection
                    Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                    If ar Is Nothing Then Continue For
                    Select Case ar.Tag.ToUpperInvariant()
                        Case "W" : ar.TextString = nhan
                        Case "H" : ar.TextString = GiaTriHCua(op)
                        Case "B" : ar.TextString = CStr(CInt(op.Width))
                    End Select
                Next
                ' Matched entries are removed, so whatever is left afterwards has no opening and
                ' is erased below.
                hienCo.Remove(oid)
                Continue For
            End If

            ' Clamp the opening to the centerline. With length 5000, DistAlong 4800 and width 900,
            ' the span is 4800..5000 and the tag sits at 4900.
            Dim sMid = Math.Max(0.0, op.DistAlong)
            Dim eMid = Math.Min(tong, op.DistAlong + op.Width)
            ' An opening lying wholly past either end leaves no span and gets no tag.
            If eMid - sMid <= BULGE_EPS Then Continue For

            Dim bp As Point3d, dt As Vector3d, tt As Vector3d
            If Not HuongTai(center, (sMid + eMid) / 2.0, bp, dt, tt) Then Continue For
            ' Equal X and Y, as at 45 degrees, gives a horizontal tag.
            Dim tagVert = Math.Abs(dt.Y) > Math.Abs(dt.X)
            ChenBlockGhiChu(db, tr, ms, bp, tagVert, s.TyLeBanVe, layer,
                            nhan, GiaTriHCua(op), CStr(CInt(op.Width)),
                            s.AppName, MARK_OPTAG, parentHandle, oid, -1)
        Next

        ' Tag con lai khong con cua tuong ung -> xoa.
        For Each kv In hienCo
            kv.Value.UpgradeOpen()
            kv.Value.Erase()
        Next
        ' Tag loi (khong hop le / trung ma) -> xoa.
        For Each id In cuaLoi
            DirectCast(tr.GetObject(id, OpenMode.ForWrite), Entity).Erase()
        Next
    End Sub

    ''' <summary>
    ''' Dat hoac cap nhat block ghi chu cua tuong (ten, chieu cao, be rong).
    ''' Neu da co tag thi cap nhat gia tri; neu chua co thi dat tag moi vao
    ''' giua doan dai nhat cua centerline khong bi cua chiem.
    ''' </summary>
    Private Sub DatBlockGhiChu(db As Database, tr As Transaction,
                               centerId As ObjectId, data As WallData)
        Dim s = WallSettings.Current

        Dim c = TryCast(tr.GetObject(centerId, OpenMode.ForRead), Polyline)
        If c Is Nothing Then Exit Sub
        Dim centerHandle As String = c.Handle.ToString()

        Dim ms = GetModelSpace(db, tr, OpenMode.ForWrite)

        Dim tagHienCo As BlockReference = Nothing
        Dim cuaLoi As New List(Of ObjectId)()

        For Each id As ObjectId In ms
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Continue For
            Dim xd = ent.GetXDataForApplication(s.AppName)
            If xd Is Nothing Then Continue For
            Dim kind As String = Nothing, ph As String = Nothing
            ReadMarkers(xd, kind, ph)
            If kind <> MARK_TAG Then Continue For

            Dim chua As Boolean = False
            If ph = centerHandle Then
                If Not GanTimGoc(c, ent, 5500.0) Then Continue For
            ElseIf GanTimGoc(c, ent, 5500.0) AndAlso
                   VoMoCoi(db, tr, ent, ph) Then
                chua = True
            Else
                Continue For
            End If

            ' Only the first block reference becomes the wall tag. Other blocks and non-blocks
            ' with this marker are erased.
            If TypeOf ent Is BlockReference AndAlso tagHienCo Is Nothing Then
                tagHienCo = DirectCast(ent, BlockReference)
                If chua Then
                    Try
                        ent.UpgradeOpen()
                        ' A wall tag carries an empty opening id.
                        ent.XData = MakeMarkerXData(s.AppName, MARK_TAG,
                                                    centerHandle, "")
                    Catch
                    End Try
                End If
            Else
                cuaLoi.Add(id)
            End If
        Next

        For Each id In cuaLoi
            DirectCast(tr.GetObject(id, OpenMode.ForWrite), Entity).Erase()
        Next

        If tagHienCo IsNot Nothing Then
            Dim nhanT As String = If(data.Name.Trim().Length > 0, data.Name.Trim(), "T?")
            For Each attId As ObjectId In tagHienCo.AttributeCollection
                Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                If ar Is Nothing Then Continue For
                Select Case ar.Tag.ToUpperInvariant()
                    Case "W" : ar.TextString = nhanT
                    Case "H" : ar.TextString = "H:" & CStr(CInt(data.Height))
                    Case "B" : ar.TextString = "B:" & CStr(CInt(data.Width))
                End Select
            Next
            ' An existing tag keeps its position; only its text is refreshed.
            Return
        End If

        Dim cuaList As New List(Of Double())()
        For Each op In data.Openings
            cuaList.Add(New Double() {op.DistAlong, op.DistAlong + op.Width})
        Next
        Dim mids = CatTheoKhoang(c, cuaList)

        Dim chon As Polyline = Nothing
        For Each m In mids
            ' Ties keep the earlier piece.
            If chon Is Nothing OrElse m.Length > chon.Length Then chon = m
        Next
        ' With no piece, no tag is placed.
        If chon Is Nothing Then
            For Each m In mids : m.Dispose() : Next
            Return
        End If
        Dim bp As Point3d, dt As Vector3d, tt As Vector3d
        Dim lpOk = HuongTai(chon, chon.Length / 2.0, bp, dt, tt)
        ' The pieces are disposed once the point is read, whether or not HuongTai succeeded.
        For Each m In mids : m.Dispose() : Next
        If Not lpOk Then Exit Sub

        Dim tagVert As Boolean = Math.Abs(dt.Y) > Math.Abs(dt.X)
        Dim layer = LayerHelper.EnsureLayer(db, tr, s.TagLayer, s.TagColor)
        Dim nhan = If(data.Name.Trim().Length > 0, data.Name.Trim(), "T?")
        ChenBlockGhiChu(db, tr, ms, bp, tagVert, s.TyLeBanVe, layer,
                        nhan, "H:" & CStr(CInt(data.Height)),
                        "B:" & CStr(CInt(data.Width)),
                        s.AppName, MARK_TAG, centerHandle, "", -1)
    End Sub

#End Region

#Region "HELPERS"

    Private Function BoHauTo(ten As String) As String
        If ten Is Nothing Then Return ""
        Dim t = ten.Trim()
        Dim i = t.LastIndexOf("-"c)
        ' The suffix must be all digits and the dash must not be the first or last character.
        ' "T1-12" gives "T1", while "T1-A", "-5" and "T1-" stay unchanged.
        If i > 0 AndAlso i < t.Length - 1 Then
            Dim hau = t.Substring(i + 1)
            Dim isNum = True
            For Each ch As Char In hau
                If Not Char.IsDigit(ch) Then isNum = False : Exit For
            Next
            If isNum Then Return t.Substring(0, i)
        End If
        Return t
    End Function

#End Region

End Module
End Namespace
