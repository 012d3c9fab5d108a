' Stores a wall's parameters as XData on its centerline polyline and rebuilds the wall's drawn
' parts from them: faces, fill hatch, plaster lines, end caps, openings and door tags.
' MakeCenterXData writes the centerline record and ReadWallData parses the same layout back, so
' the two must change together. EnsureRegApp must register the application name before any XData
' using it is assigned. CreateWall appends the centerline, attaches its record and calls
' BuildDerived inside one transaction. BuildDerived expects the caller's open transaction and
' model space opened for write, and it disposes every temporary polyline it clones or slices.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Partial Public Module WallEngine
    ''' <summary>
    ''' Marker strings are written as the first ASCII string of a derived entity's XData;
    ''' ReadMarkers returns that first string as the marker.
    ''' </summary>
    Private Const MARK_FACE As String = "FACE"
    Private Const MARK_HATCH As String = "HATCH"
    Private Const MARK_TAG As String = "TAG"
    Private Const MARK_PLASTER As String = "PLASTER"
    Private Const MARK_OPTAG As String = "OPTAG"
    Private Const EPS_TRONG As Double = 0.25


    ''' <summary>
    ''' Opens the RegAppTable for read and upgrades it to write only when appName is missing, so
    ''' repeated calls add nothing. AutoCAD rejects XData that names an unregistered application, so
    ''' this must run before XData is assigned in the same transaction.
    ''' </summary>
    Public Sub EnsureRegApp(ByVal db As Database, ByVal tr As Transaction, ByVal appName As String)
        Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
        If Not rat.Has(appName) Then
            ' The table was opened ForRead above, so Add would fail without upgrading it first.
            rat.UpgradeOpen()
            Dim rarec As New RegAppTableRecord()
            rarec.Name = appName
            rat.Add(rarec)
            ' Registers the new record with the transaction, so it is committed or rolled back
            ' together with the rest of the work.
            tr.AddNewlyCreatedDBObject(rarec, True)
        End If
    End Sub

    ''' <summary>
    ''' Builds the centerline record in a fixed order: the app name, MARK_CENTER, the width as a
    ''' 1040 real, the serialized WallData, one string per opening, then an optional partner list.
    ''' ReadWallData relies on this shape. It treats the first unprefixed string as the WallData and
    ''' keeps openings only if their string starts with "OP|".
    ''' </summary>
    Private Function MakeCenterXData(ByVal appName As String, ByVal data As WallData) As ResultBuffer
        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), appName))
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), MARK_CENTER))
        ' dxf 1040: chiều dày tường
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataReal), data.Width))
        ' This string must not start with "OP|" or "JN|", or ReadWallData would file it as an
        ' opening or a partner list instead of the wall data.
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), data.Serialize()))
        ' ghi luôn các lỗ/cửa hiện có
        For Each o As WallOpening In data.Openings
            rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), o.Serialize()))
        Next
        ' ghi danh sách tường nối: "JN|handle1,handle2,..."
        If data.Partners.Count > 0 Then
            ' With two partners "2A1" and "2B7" this writes "JN|2A1,2B7". With no partners no
            ' entry is written, and ReadWallData then returns an empty Partners list.
            rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "JN|" & String.Join(",", data.Partners.ToArray())))
        End If
        Return rb
    End Function

    ''' <summary>
    ''' Builds a marker record laid out as app name, marker, parent handle, then extra. Extra is
    ''' written only when it is non-empty, so DocMarkerThu3 returns "" for a record built without
    ''' it.
    ''' </summary>
    Friend Function MakeMarkerXData(ByVal appName As String, ByVal marker As String,
                                     ByVal parentHandle As String, Optional ByVal extra As String = "") As ResultBuffer
        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), appName))
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), marker))
        rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), parentHandle))
        If extra IsNot Nothing AndAlso extra.Length > 0 Then
            rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), extra))
        End If
        Return rb
    End Function

    ''' <summary>
    ''' Counts only 1000-code ASCII strings; the 1001 app-name entry is skipped. It returns the
    ''' third one, which on a MakeMarkerXData record is the extra value. It returns "" when there
    ''' are fewer than three.
    ''' </summary>
    Private Function DocMarkerThu3(ByVal rb As ResultBuffer) As String
        Dim soString As Integer = 0
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                soString += 1
                If soString = 3 Then Return CStr(tv.Value)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Assigns the first ASCII string to marker and the second to parent, and ignores any later
    ''' strings. A value stays Nothing when the buffer has too few strings.
    ''' </summary>
    Private Sub ReadMarkers(ByVal rb As ResultBuffer, ByRef marker As String, ByRef parent As String)
        ' Both outputs are ByRef and are cleared first, so stale caller values never survive a
        ' short buffer.
        marker = Nothing : parent = Nothing
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode <> CInt(DxfCode.ExtendedDataAsciiString) Then Continue For
            If marker Is Nothing Then
                marker = CStr(tv.Value)
            ElseIf parent Is Nothing Then
                parent = CStr(tv.Value)
            End If
        Next
    End Sub

    ' Đọc thông số tường từ một Polyline (tim) đã mang XData
    Public Function ReadWallData(ByVal tr As Transaction, ByVal centerId As ObjectId) As WallData
        ' TryCast gives Nothing for a non-entity object, so the caller receives Nothing instead of
        ' an exception.
        Dim ent As Entity = TryCast(tr.GetObject(centerId, OpenMode.ForRead), Entity)
        If ent Is Nothing Then Return Nothing
        ' GetXDataForApplication returns Nothing when the entity has no XData under this app name.
        Dim rb As ResultBuffer = ent.GetXDataForApplication(WallSettings.Current.AppName)
        If rb Is Nothing Then Return Nothing
        Dim laTimTuong As Boolean = False
        Dim width As Double = 0
        Dim coWidth As Boolean = False
        Dim data As WallData = Nothing
        Dim openings As New List(Of WallOpening)
        Dim partners As New List(Of String)
        ' Each ASCII string is classified by exact match or prefix, in this order: the centerline
        ' marker, "OP|" openings, the "JN|" partner list, and otherwise wall data.
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                Dim s As String = CStr(tv.Value)
                If s = MARK_CENTER Then
                    laTimTuong = True
                ElseIf s.StartsWith("OP|") Then
                    ' An opening string that fails to deserialize to Nothing is dropped silently.
                    Dim op As WallOpening = WallOpening.Deserialize(s)
                    If op IsNot Nothing Then openings.Add(op)
                ElseIf s.StartsWith("JN|") Then
                    ' Tokens are trimmed and empty ones skipped, so "JN|2A1, ,2B7" yields two
                    ' partners.
                    For Each t As String In s.Substring(3).Split(","c)
                        If t.Trim().Length > 0 Then partners.Add(t.Trim())
                    Next
                ElseIf data Is Nothing Then
                    ' Only the first unprefixed string becomes the wall data; later unprefixed
                    ' strings are ignored.
                    data = WallData.Deserialize(s)
                End If
            ElseIf tv.TypeCode = CInt(DxfCode.ExtendedDataReal) AndAlso Not coWidth Then
                width = CDbl(tv.Value) : coWidth = True
            End If
        Next
        ' A buffer without MARK_CENTER, such as a marker record on a face or hatch, yields Nothing
        ' even if other entries parsed.
        If Not laTimTuong Then Return Nothing
        ' When there is no data string, a default WallData is used and then filled with width,
        ' openings and partners.
        If data Is Nothing Then data = New WallData()
        ' The real value overrides the width held in the serialized data, because it is applied
        ' after deserialization.
        If coWidth Then data.Width = width   ' ưu tiên chiều dày 1040
        ' The parsed lists replace whatever the deserialized WallData held.
        data.Openings = openings
        data.Partners = partners
        Return data
    End Function

    ' ===== Tạo tường từ polyline tim =====
    Public Function CreateWall(ByVal db As Database, ByVal centerline As Polyline,
                               ByVal data As WallData, ByVal drawFill As Boolean) As ObjectId
        Dim settings As WallSettings = WallSettings.Current
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The app must be registered before the XData assignment below.
            EnsureRegApp(db, tr, settings.AppName)
            Dim centerLayerId As ObjectId = LayerHelper.EnsureLayer(db, tr, settings.CenterLayer, settings.CenterColor)
            Dim ms As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)

            ' CoHatch is set before the XData is built, so the stored record matches what
            ' BuildDerived draws.
            data.CoHatch = drawFill
            centerline.LayerId = centerLayerId
            ' An entity gets its handle only once it is appended to the database. That is why the
            ' handle is read after this call.
            Dim centerId As ObjectId = ms.AppendEntity(centerline)
            tr.AddNewlyCreatedDBObject(centerline, True)
            ' XData is attached after the entity is appended and registered with the transaction.
            centerline.XData = MakeCenterXData(settings.AppName, data)

            Dim parentHandle As String = centerline.Handle.ToString()
            ' The derived geometry carries the centerline handle as its parent.
            BuildDerived(db, tr, ms, centerline, data, parentHandle, drawFill)
            ' If anything throws before Commit, disposing the uncommitted transaction aborts it.
            ' That discards the centerline together with any derived entities.
            tr.Commit()
            Return centerId
        End Using
    End Function

    ' Vẽ mặt tường, hatch, trát và cửa cho một data (tạo mới). Gọi trong transaction hiện tại.
    Private Sub BuildDerived(ByVal db As Database, ByVal tr As Transaction,
                             ByVal ms As BlockTableRecord, ByVal center As Polyline,
                             ByVal data As WallData, ByVal parentHandle As String,
                             ByVal drawFill As Boolean)
        Dim settings As WallSettings = WallSettings.Current
        ' Layer mặt tường
        Dim mtLayerId As ObjectId = LayerHelper.EnsureLayer(db, tr, settings.WallLayer, settings.WallColor)
        ' 0) tường nối & kéo dài mặt (chỉ tường hở 2 đầu)
        Dim dlTrai As Double = DauOffsetTrai(center)
        ' The partner bodies, plaster bodies and end points collected here drive extension,
        ' mitering, clipping and hatch exclusion.
        Dim partnerInfos As List(Of PartnerInfo) = DocPartners(db, tr, data, parentHandle, center)
        Dim partnerRects As New List(Of Point3d())
        Dim partnerTratRects As New List(Of Point3d())    ' phần trát của mỗi partner
        For Each pt As PartnerInfo In partnerInfos
            partnerRects.AddRange(pt.Rects)
            partnerTratRects.AddRange(pt.RectsTrat)
        Next
        ' Separate clones are used for faces and plaster, so each can be extended by its own
        ' amount. The clones are disposed in Finally.
        Dim faceBase As Polyline = CType(center.Clone(), Polyline)
        Dim keoTrai As Double = 0
        Dim batTrai As Boolean = False, batPhai As Boolean = False
        Dim faceTratBase As Polyline = CType(center.Clone(), Polyline)
        Dim keoTratTrai As Double = 0
        Dim batTratTrai As Boolean = False, batTratPhai As Boolean = False
        Dim keoPhai As Double = 0, keoTratPhai As Double = 0
        ' Extensions apply only to an open centerline with partners. Otherwise keoTrai and keoPhai
        ' stay 0 and batTrai and batPhai stay False, so both end caps are drawn.
        If partnerInfos.Count > 0 AndAlso Not center.Closed Then
            ' The face pass (False) uses faceBase and the plaster pass (True) uses faceTratBase.
            ' keoPhai, batTrai and batPhai are read later as the end-side extension and the
            ' end-closed flags.
            keoTrai = KeoDaiQuaGiao(faceBase, partnerInfos, data.Width, False, batTrai, batPhai, keoPhai)
            keoTratTrai = KeoDaiQuaGiao(faceTratBase, partnerInfos, data.Width, True, batTratTrai, batTratPhai, keoTratPhai)
        End If
        ' 0c) miter hai đầu mút tim — cho mặt tường và lớp trát
        Dim miterT As New MiterDauInfo(), miterP As New MiterDauInfo()
        Dim miterTrat As New MiterDauInfo(), miterPTrat As New MiterDauInfo()
        If partnerInfos.Count > 0 AndAlso Not center.Closed Then
            ' Both face offsets, plus and minus half the width, are gathered into miterT for the
            ' start (True) and into miterP for the end (False).
            Dim oT As Double = data.Width / 2.0, oP As Double = -data.Width / 2.0   ' hai mặt tường
            NapMiter(db, tr, miterT, center, True, oT, partnerInfos, False, data.Width)
            NapMiter(db, tr, miterT, center, True, oP, partnerInfos, False, data.Width)
            NapMiter(db, tr, miterP, center, False, oT, partnerInfos, False, data.Width)
            NapMiter(db, tr, miterP, center, False, oP, partnerInfos, False, data.Width)
            ' đường trát
            If data.PlasterLeft.CoTrat() Then
                ' The plaster offset is half the width plus the thickness. For example, width 200
                ' and thickness 15 give 115, scaled by dlTrai.
                Dim oTt As Double = (data.Width / 2.0 + data.PlasterLeft.Thickness) * dlTrai
                NapMiter(db, tr, miterTrat, center, True, oTt, partnerInfos, True, data.Width)
                NapMiter(db, tr, miterPTrat, center, False, oTt, partnerInfos, True, data.Width)
            End If
            If data.PlasterRight.CoTrat() Then
                Dim oPt As Double = -(data.Width / 2.0 + data.PlasterRight.Thickness) * dlTrai
                NapMiter(db, tr, miterTrat, center, True, oPt, partnerInfos, True, data.Width)
                NapMiter(db, tr, miterPTrat, center, False, oPt, partnerInfos, True, data.Width)
            End If
            ' bổ sung đỉnh miter vào đoạn kéo dài
            BoSungKeoMiter(faceBase, True, miterT, keoTrai)
            BoSungKeoMiter(faceBase, False, miterP, keoPhai)
            BoSungKeoMiter(faceTratBase, True, miterTrat, keoTratTrai)
            BoSungKeoMiter(faceTratBase, False, miterPTrat, keoTratPhai)
        End If
        ' đầu có miter: partner nối ở đầu đó dùng chùm gốc
        Dim srcRects As List(Of Point3d()) = partnerRects
        Dim srcTratRects As List(Of Point3d()) = partnerTratRects
        If miterT.CoBatKy OrElse miterP.CoBatKy Then
            srcRects = New List(Of Point3d())()
            srcTratRects = New List(Of Point3d())()
            For Each pt As PartnerInfo In partnerInfos
                Dim trung As Boolean = (miterT.CoBatKy AndAlso LaPartnerLDau(pt, center, True, data.Width)) _
                                    OrElse (miterP.CoBatKy AndAlso LaPartnerLDau(pt, center, False, data.Width))
                srcRects.AddRange(If(trung AndAlso pt.RectsGoc IsNot Nothing, pt.RectsGoc, pt.Rects))
                srcTratRects.AddRange(If(trung AndAlso pt.RectsTratGoc IsNot Nothing, pt.RectsTratGoc, pt.RectsTrat))
            Next
        End If
        ' These lists start empty so the Finally block can dispose them even if an exception
        ' occurs before they are filled.
        Dim slices As New List(Of Polyline)()
        Dim slicesTrat As New List(Of Polyline)()    ' đoạn của đường trát
        Dim sliceHatch As New List(Of Polyline)()    ' đoạn để hatch
        Try
            ' ----- 1. mặt tường (khoét phần cửa) -----
            Dim dauCua As Double = 0
            ' Opening gaps are widened by the plaster thickness on each side, using the left
            ' plaster when present and otherwise the right.
            If data.PlasterLeft.CoTrat() Then
                dauCua = data.PlasterLeft.Thickness
            ElseIf data.PlasterRight.CoTrat() Then
                dauCua = data.PlasterRight.Thickness
            End If
            Dim cuaHatchRects As New List(Of Double())()
            Dim cuaTratHatchRects As New List(Of Double())()      ' khoảng cửa trên đường trát
            For Each co As WallOpening In data.Openings
                ' Intervals are measured along faceBase, which starts keoTrai before the
                ' centerline. For example, DistAlong 1000, Width 900, dauCua 15 and keoTrai 100
                ' give {1085, 2015}.
                cuaHatchRects.Add(New Double() {co.DistAlong - dauCua + keoTrai, co.DistAlong + co.Width + dauCua + keoTrai})
                cuaTratHatchRects.Add(New Double() {co.DistAlong - dauCua + keoTratTrai,
                                                    co.DistAlong + co.Width + dauCua + keoTratTrai})
            Next
            ' Face slices and plaster slices are cut from their own extended bases using their own
            ' shifted intervals.
            slices = CatTheoKhoang(faceBase, cuaHatchRects)
            slicesTrat = CatTheoKhoang(faceTratBase, cuaTratHatchRects)
            ' offset 2 biên cho cả 2 bên, cắt theo chùm tường nối
            Dim daTim As Double = data.Width / 2.0
            For Each sl As Polyline In slices
                ' Only a slice starting within 1.0 of the base start gets the start miter, and
                ' likewise at the end. Interior slices get Nothing.
                Dim mtT As MiterDauInfo = If(sl.StartPoint.DistanceTo(faceBase.StartPoint) < 1.0, miterT, Nothing)
                Dim mtP As MiterDauInfo = If(sl.EndPoint.DistanceTo(faceBase.EndPoint) < 1.0, miterP, Nothing)
                VeOffsetCat(ms, tr, sl, daTim, srcRects, mtLayerId, MARK_FACE, settings.AppName, parentHandle, center, mtT, mtP)
                VeOffsetCat(ms, tr, sl, -daTim, srcRects, mtLayerId, MARK_FACE, settings.AppName, parentHandle, center, mtT, mtP)
            Next
            ' đầu bịt cho đoạn hở hai đầu
            If Not center.Closed Then
                ' Each open end is capped unless the extension step reported it as closed by a
                ' partner.
                If Not batTrai Then VeBoTuongDau(ms, tr, center, True, data.Width, mtLayerId, settings.AppName, parentHandle)
                If Not batPhai Then VeBoTuongDau(ms, tr, center, False, data.Width, mtLayerId, settings.AppName, parentHandle)
            End If

            ' ----- 2. hatch mặt tường -----
            If drawFill Then
                Dim fillLayerId As ObjectId = LayerHelper.EnsureLayer(db, tr, settings.FillLayer, settings.FillColor)
                Dim fillPattern As String = settings.FillPattern
                Dim fillScale As Double = settings.FillScale
                ' A material found by symbol overrides both the default pattern and the default
                ' scale.
                Dim matMat As WallMaterial = MaterialStore.FindBySymbol(data.MaterialSymbol)
                If matMat IsNot Nothing Then
                    fillPattern = matMat.HatchPattern : fillScale = matMat.HatchScale
                End If
                ' khoảng bỏ hatch: phần cửa + phần giao với tường nối
                Dim cuaRects As New List(Of Double())(cuaHatchRects)
                Dim libM As Double = center.Length
                Dim rectsD As List(Of Point3d()) = CacRectThan(center, data.Width)
                ' đầu mút tường này
                Dim dauMutCua As New List(Of Point3d)()
                ' A closed centerline has no end points, so for it laMut and ganTrenPt can never
                ' become True.
                If Not center.Closed Then
                    dauMutCua.Add(center.StartPoint) : dauMutCua.Add(center.EndPoint)
                End If
                For Each pt As PartnerInfo In partnerInfos
                    ' đầu của partner chạm đầu mút tường này?
                    Dim laMut As Boolean = False
                    For Each d As Point3d In pt.DauCuoi
                        For Each dMut As Point3d In dauMutCua
                            ' A partner end counts as meeting this wall's end when closer than the
                            ' two widths combined. For example, widths 200 and 100 give a limit of
                            ' 300.
                            If d.DistanceTo(dMut) < data.Width + pt.Width Then laMut = True
                        Next
                    Next
                    Dim ganTrenPt As Boolean = False
                    Dim ganTrenMinh As Boolean = False
                    If Not laMut Then
                        ' đầu mình nằm trên thân partner / đầu partner nằm trên thân mình
                        For Each dMut As Point3d In dauMutCua
                            If GanThan(dMut, pt.Rects, 1.0) Then ganTrenPt = True
                        Next
                        For Each d As Point3d In pt.DauCuoi
                            If GanThan(d, rectsD, 1.0) Then ganTrenMinh = True
                        Next
                    End If
                    Dim laTroiNgangPt As Boolean
                    ' If only this wall's end lies on the partner, laTroiNgangPt is True; if only
                    ' the partner's end lies on this wall, it is False. Both, neither, or an
                    ' end-to-end join are decided by PartnerTroiHon.
                    If ganTrenPt AndAlso Not ganTrenMinh Then
                        laTroiNgangPt = True
                    ElseIf ganTrenMinh AndAlso Not ganTrenPt Then
                        laTroiNgangPt = False
                    Else
                        laTroiNgangPt = PartnerTroiHon(pt, data, libM, parentHandle)
                    End If
                    ' When True, the partner's whole crossing is left unhatched, except crossings
                    ' near a mitered end where this partner forms the corner. When False, only the
                    ' partner's openings are left out.
                    If laTroiNgangPt Then
                        ' partner nối góc ở đầu có miter: bỏ khoảng giao ở đầu đó
                        Dim mitMatTrongT As Boolean = miterT.CoBatKy AndAlso LaPartnerLDau(pt, center, True, data.Width)
                        Dim mitMatTrongP As Boolean = miterP.CoBatKy AndAlso LaPartnerLDau(pt, center, False, data.Width)
                        For Each kG As Double() In CacKhoangGiaoTrenTim(faceBase, pt.Rects)
                            ' For example, keoTrai 100, width 200 and partner width 100 skip any
                            ' crossing that starts at or before 400.
                            If mitMatTrongT AndAlso kG(0) <= keoTrai + data.Width + pt.Width Then Continue For
                            If mitMatTrongP AndAlso kG(1) >= faceBase.Length - keoPhai - data.Width - pt.Width Then Continue For
                            cuaRects.Add(kG)
                        Next
                    Else
                        ' chỉ bỏ hatch phần cửa của partner
                        cuaRects.AddRange(CacKhoangGiaoTrenTim(faceBase, pt.OpeningRects))
                    End If
                Next
                ' đoạn kéo dài ở đầu không có miter: bỏ hatch phần trước khoảng giao
                Dim ltsg As Double = faceBase.Length
                For Each ptS As PartnerInfo In partnerInfos
                    For Each kG As Double() In CacKhoangGiaoTrenTim(faceBase, ptS.Rects)
                        ' At an extended start without a miter, a crossing that ends inside the
                        ' extension leaves the stub before it unhatched. For example, keoTrai 150
                        ' and crossing {40, 140} add {0, 40}.
                        If keoTrai > 1.0 AndAlso kG(1) <= keoTrai + 1.0 AndAlso kG(0) > 1.0 AndAlso Not miterT.CoBatKy Then
                            cuaRects.Add(New Double() {0.0, kG(0)})
                        End If
                        ' Mirror of the start rule: the stub after a crossing inside the end
                        ' extension, up to the full base length, is left unhatched.
                        If keoPhai > 1.0 AndAlso kG(0) >= ltsg - keoPhai - 1.0 AndAlso kG(1) < ltsg - 1.0 AndAlso Not miterP.CoBatKy Then
                            cuaRects.Add(New Double() {kG(1), ltsg})
                        End If
                    Next
                Next
                ' chia lại theo các khoảng bỏ hatch
                sliceHatch = CatTheoKhoang(faceBase, cuaRects)
                For Each sl As Polyline In sliceHatch
                    If XaTimGoc(sl, center, 5.0) Then Continue For ' đoạn nằm xa tim gốc: bỏ qua
                    ' Hatch slices take the same end-miter rule as the face slices, based on
                    ' distance to the faceBase ends.
                    Dim mltT As MiterDauInfo = If(sl.StartPoint.DistanceTo(faceBase.StartPoint) < 1.0, miterT, Nothing)
                    Dim mltP As MiterDauInfo = If(sl.EndPoint.DistanceTo(faceBase.EndPoint) < 1.0, miterP, Nothing)
                    BuildFill(ms, tr, sl, data.Width, fillLayerId, settings.AppName, parentHandle,
                              fillPattern, fillScale, mltT, mltP)
                Next
            End If

            ' Any of the four plaster sides turns on this section. The left and right lines and
            ' the two end caps are still each gated by their own side.
            Dim coTrat As Boolean = data.PlasterLeft.CoTrat() OrElse data.PlasterRight.CoTrat() _
                               OrElse data.PlasterTop.CoTrat() OrElse data.PlasterBottom.CoTrat()

            ' ----- 3. hai viền trát -----
            If coTrat Then
                ' A layer left Null means that side has no plaster, and its line is skipped below.
                Dim lopTral As ObjectId = ObjectId.Null, lopTrap As ObjectId = ObjectId.Null
                If data.PlasterLeft.CoTrat() Then lopTral = LayerTrat(db, tr, data.PlasterLeft.Mode)
                If data.PlasterRight.CoTrat() Then lopTrap = LayerTrat(db, tr, data.PlasterRight.Mode)
                For Each sl As Polyline In slicesTrat
                    ' Plaster slices are matched against faceTratBase and use the plaster miters,
                    ' not the face ones.
                    Dim mtT As MiterDauInfo = If(sl.StartPoint.DistanceTo(faceTratBase.StartPoint) < 1.0, miterTrat, Nothing)
                    Dim mtP As MiterDauInfo = If(sl.EndPoint.DistanceTo(faceTratBase.EndPoint) < 1.0, miterPTrat, Nothing)
                    If Not lopTral.IsNull Then
                        VeOffsetCat(ms, tr, sl, (daTim + data.PlasterLeft.Thickness) * dlTrai, srcTratRects, lopTral, MARK_PLASTER, settings.AppName, parentHandle, center, mtT, mtP)
                    End If
                    If Not lopTrap.IsNull Then
                        VeOffsetCat(ms, tr, sl, -(daTim + data.PlasterRight.Thickness) * dlTrai, srcTratRects, lopTrap, MARK_PLASTER, settings.AppName, parentHandle, center, mtT, mtP)
                    End If
                Next
                ' ----- 3c. nắp trát hai đầu (chỉ đoạn hở hai đầu) -----
                If Not center.Closed Then
                    ' The top cap goes at the start and the bottom cap at the end, each only if
                    ' that side is plastered and the extension did not close that end.
                    If data.PlasterTop.CoTrat() AndAlso Not batTratTrai Then
                        AddEndCap(db, ms, tr, center, True, data, settings.AppName, parentHandle)
                    End If
                    If data.PlasterBottom.CoTrat() AndAlso Not batTratPhai Then
                        AddEndCap(db, ms, tr, center, False, data, settings.AppName, parentHandle)
                    End If
                End If
            End If

            ' ----- 4. lỗ cửa (nếu có) -----
            If data.Openings.Count > 0 Then
                Dim lopCua As ObjectId = LayerHelper.EnsureLayer(db, tr, settings.DoorLayer, settings.DoorColor)
                Dim daTrat As Double = 0
                ' lopCuaTrat stays Null when daTrat is 0, so the default mode is not used to
                ' create a layer.
                Dim matTrat As String = "Trong"
                If data.PlasterLeft.CoTrat() Then
                    daTrat = data.PlasterLeft.Thickness : matTrat = data.PlasterLeft.Mode
                ElseIf data.PlasterRight.CoTrat() Then
                    daTrat = data.PlasterRight.Thickness : matTrat = data.PlasterRight.Mode
                End If
                Dim lopCuaTrat As ObjectId = ObjectId.Null
                If daTrat > 0 Then lopCuaTrat = LayerTrat(db, tr, matTrat)
                EnsureLinetype(db, tr, "HIDDEN") ' nét khuất cần có linetype HIDDEN
                ' Each opening is drawn by three calls sharing the same plaster depth and layers.
                For Each op As WallOpening In data.Openings
                    VeLoCua(ms, tr, center, op, data, daTrat, lopCua, lopCuaTrat, settings, parentHandle)
                    VeNetMoQuaLo(db, ms, tr, center, op, data, daTrat, mtLayerId, settings.AppName, parentHandle)
                    VeKyHieuCanh(ms, tr, center, op, data, lopCua, settings.AppName, parentHandle)
                Next
            End If

            ' đồng bộ tag cửa
            DongBoTagCua(db, tr, center, data, parentHandle)
        Finally
            ' giải phóng các polyline tạm
            For Each pl As Polyline In slices : pl.Dispose() : Next
            ' The slices and the two clones are working copies. They are disposed here, with the
            ' first slice list just above, whether drawing succeeded or threw.
            For Each pl As Polyline In slicesTrat : pl.Dispose() : Next
            For Each pl As Polyline In sliceHatch : pl.Dispose() : Next
            faceBase.Dispose()
            faceTratBase.Dispose()
        End Try
    End Sub

End Module
End Namespace
