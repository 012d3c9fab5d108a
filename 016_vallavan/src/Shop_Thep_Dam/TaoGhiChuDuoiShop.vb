' Builds the notes for bottom bars on beam shop drawings. For each bar curve it draws a circle
' with the SH text and a second text built from SL1, DK, A and, optionally, the length. It can
' also add one dimension per straight leg. The main function orients the note along the curve's
' longest straight segment and places everything on the database. It then moves the circle to sit
' before the start of the count text. Each created entity carries MIVELIA.TTH.NOTE xdata pointing
' back to its source curve, and all are returned in creation order.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam

Public Module TaoGhiChuDuoiShop
    ''' <summary>
    ''' Any missing settings window, missing checkbox, unset check state or exception counts as
    ''' enabled, so notes are produced by default.
    ''' </summary>
    Public Function GhiChuThepDuoiBat() As Boolean
        Try
            Dim sts = MyCommands._ShopThepSettingsWPF
            If sts Is Nothing OrElse sts.GhiChuThepDuoi Is Nothing Then Return True
            Return sts.GhiChuThepDuoi.IsChecked.GetValueOrDefault(True)
        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' The len flag appends the length to the count text. A non-null rb is attached as xdata to the
    ''' SH text, and dimleg adds leg dimensions through DimThepMoiDoan_Shop.
    ''' </summary>
    Public Function TaoGhiChu_fom_Shop_Dam_DUOI(st As SteelInfor, cvs As List(Of Curve), tr As Transaction,
                                                btr As BlockTableRecord,
                                           Optional len As Boolean = False, Optional rb As ResultBuffer = Nothing,
                                           Optional dimleg As Boolean = False) As List(Of Entity)

        ' The note text height sets the circle radius, the text heights and every offset. The
        ' dimension style for the leg dimensions is found by a name built from this height.
        Dim ha As Double = cao_chu_ghi_chu_thep()
        Khoi_Tao_Dim_Style_Htext(CInt(ha))
        Dim nameDimstyle = SYS_DIMSTYLE_SXC & CStr(ha)

        Dim ents As New List(Of Entity)
        Dim dsId = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, nameDimstyle, Mat_Bang_Dam.Tbls.TBType.DimStyle)

        Dim p1 As Point3d, p2 As Point3d
        For Each c In cvs
            ' Curves of 5 units or less get no note, and neither do bars with SH, DK, SL1 and DAI
            ' all empty.
            If Length(c) <= 5.0 Then Continue For
            If st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "" AndAlso st.DAI = "" Then Continue For
            TimDoanDaiNhat_ShopDuoi(c, p1, p2)
            Dim cent = MidPointTo(p1, p2)
            Dim Pa = p1 : Dim Pb = p2
            ' Endpoints are ordered left to right, or bottom to top when X agrees within 0.1, so
            ' text never reads right to left.
            If Pa.X > Pb.X Or (Maths.Eq(Pa.X, Pb.X, 0.1) And Pa.Y > Pb.Y) Then
                Dim tmp = Pa
                Pa = Pb
                Pb = tmp
            End If

            Dim vt As Vector3d = Pa.GetVectorTo(Pb).GetNormal()
            ' A nearly vertical segment can still point down here, for example with X differing by
            ' 0.05 but Y falling; it is forced upward.
            If vt.IsCodirectionalTo(-Vector3d.YAxis, New Tolerance(0.1, 0.1)) Then vt = Vector3d.YAxis
            ' vtd is vt turned 90° clockwise. For vt = (1,0,0) it gives (0,-1,0), so the note sits
            ' one text height below a horizontal bar.
            Dim vtd = vt.RotateBy(-Math.PI / 2, Vector3d.ZAxis)

            Dim scale As Double = 1.0

            ' Tạo vòng tròn ghi chú
            Dim cir As New Circle(cent + vtd * ha, Vector3d.ZAxis, ha)
            Tbls.SetLayer(cir, LA_KHAC)
            Xdatas.AddXdata(cir, "MIVELIA.TTH.NOTE", "CC", c.ObjectId)
            cir.ToDatabase(tr, btr)
            ents.Add(cir)

            ' Thêm text số hiệu
            Dim tx0 As New DBText
            tx0.Height = ha
            ' A missing SH shows as "???" in colour 1; otherwise the colour is ByLayer (256).
            tx0.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
            Tbls.SetTextStyle(tx0, "STEXT")
            Tbls.SetLayer(tx0, LA_TEXT)
            tx0.VerticalMode = TextVerticalMode.TextVerticalMid
            tx0.HorizontalMode = TextHorizontalMode.TextCenter
            tx0.Position = cir.Center
            tx0.AlignmentPoint = cir.Center
            tx0.Rotation = vt.AngleOnPlane(New Plane())
            tx0.WidthFactor = 0.7
            tx0.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            If rb.IsNN Then tx0.XData = rb
            Xdatas.AddXdata(tx0, "MIVELIA.TTH.NOTE", "SH", c.ObjectId)
            tx0.ToDatabase(tr, btr)
            ents.Add(tx0)

            ' Thêm text SL1DK 
            Dim tx1 As DBText = TryCast(tx0.Clone, DBText)
            tx1.HorizontalMode = TextHorizontalMode.TextCenter
            tx1.VerticalMode = TextVerticalMode.TextBottom

            ' A rounding unit of 0 means the length is only rounded to whole units. The
            ' shop-settings list is read first, then the beam-rebar window.
            Dim lamTronDonVi As Integer = 0
            Try
                If MyCommands._ShopThepSettingsWPF IsNot Nothing AndAlso MyCommands._ShopThepSettingsWPF.LamtronL IsNot Nothing AndAlso MyCommands._ShopThepSettingsWPF.LamtronL.SelectedValue IsNot Nothing Then
                    Integer.TryParse(MyCommands._ShopThepSettingsWPF.LamtronL.SelectedValue.ToString(), lamTronDonVi)
                End If
                ' fallback hoặc lấy từ giao diện tạo thép dầm
                If lamTronDonVi = 0 AndAlso vallavan.Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso vallavan.Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso vallavan.Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                    Integer.TryParse(vallavan.Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString(), lamTronDonVi)
                End If
            Catch
                lamTronDonVi = 0
            End Try
            ' With SL1 "2", DK "16", A empty, len True and a length of 1234.4, the text becomes
            ' "2%%c16-L=1234". AutoCAD draws %%c as the diameter sign.
            Dim len0 = Math.Round(Length(c), 0)
            tx1.TextString = st.SL1 & "%%c" & st.DK & If(String.IsNullOrEmpty(st.A), "", "a" & st.A) &
                If(len,
                "-L=" & If(lamTronDonVi > 0, SteelInfor.Round(len0, lamTronDonVi).ToString("0"), len0.ToString("0")), "")
            tx1.AlignmentPoint = cent
            tx1.VerticalMode = TextVerticalMode.TextVerticalMid
            ' The count text turns colour 1 when DK is empty, non-numeric or below 2.
            tx1.ColorIndex = If(Not String.IsNullOrWhiteSpace(st.DK) AndAlso Mat_Bang_Dam.Maths.CInt(st.DK, 0) >= 2, 256, 1)
            Xdatas.AddXdata(tx1, "MIVELIA.TTH.NOTE", "SL1DK", c.ObjectId)
            tx1.ToDatabase(tr, btr)
            ents.Add(tx1)

            ' Widths are measured on unrotated, disposable clones so the bounds give true text
            ' lengths along the text direction.
            Dim tx2 As DBText = TryCast(tx1.Clone, DBText)
            tx2.Rotation = 0

            ' Dời tâm vòng tròn ra ngoài
            Dim wx2 = tx2.Bounds.Value.Width
            tx2.Dispose()
            Dim tx3 As DBText = TryCast(tx0.Clone, DBText)
            tx3.Rotation = 0
            Dim hy2 = If(tx3.Bounds.HasValue, tx3.Bounds.Value.Width, 2 * cir.Radius)
            tx3.Dispose()
            ' Example: ha 2.5 and an SH width of 3 give dx = max(2.5, 1.5) + 1.25 = 3.75.
            Dim dx = Math.Max(cir.Radius, hy2 / 2) + 0.5 * ha
            ' The circle centre moves backward from the count text's middle by half its width plus
            ' dx. It then moves ha to the vtd side, so the circle ends up just before the text.
            cir.Center = tx1.AlignmentPoint.Polar(tx1.Rotation + Math.PI, wx2 / 2 + dx).Polar(tx1.Rotation - Math.PI / 2, scale * ha)
            tx0.AlignmentPoint = cir.Center
            ' The count text is shifted by ha to the same side, so both stay beside the bar rather
            ' than on it.
            tx1.AlignmentPoint = cent + vtd * scale * ha

            If dimleg Then DimThepMoiDoan_Shop(c, st, dsId, lamTronDonVi, ents)
        Next

        Return ents
    End Function

    ''' <summary>
    ''' Returns the endpoints used to orient the note.
    ''' </summary>
    Private Sub TimDoanDaiNhat_ShopDuoi(cv As Curve, ByRef segP1 As Point3d, ByRef segP2 As Point3d)
        Dim ln = TryCast(cv, Line)
        If ln IsNot Nothing Then
            segP1 = ln.StartPoint : segP2 = ln.EndPoint
            Return
        End If

        Dim p = TryCast(cv, Polyline)
        If p IsNot Nothing AndAlso p.NumberOfVertices >= 2 Then
            Dim maxLen = -1.0
            segP1 = p.GetPoint3dAt(0) : segP2 = p.GetPoint3dAt(Math.Min(1, p.NumberOfVertices - 1))

            ' Only segments up to the last vertex are compared, and arcs are skipped. If every
            ' segment is an arc, the first two vertices remain the result.
            For i = 0 To p.NumberOfVertices - 2
                ' Chỉ xử lý đoạn thẳng
                If p.GetSegmentType(i) = SegmentType.Arc Then Continue For
                Dim seg = p.GetLineSegmentAt(i)
                Dim len = seg.Length
                If len > maxLen Then
                    maxLen = len
                    segP1 = seg.StartPoint
                    segP2 = seg.EndPoint
                End If
            Next
        Else
            ' For other curve types, a short chord from the midpoint (10 units, clamped to the
            ' curve end) gives the local direction.
            segP1 = cv.GetPointAtDist(0.5 * Length(cv))
            segP2 = cv.GetPointAtDist(Math.Min(Length(cv), 0.5 * Length(cv) + 10))
        End If
    End Sub

    Private Sub DimThepMoiDoan_Shop(cv As Curve, st As SteelInfor, dimstyleid As ObjectId, lamTronDonVi As Integer, ents As List(Of Entity))


        ' ccs keeps the original vertices for the cut-segment dimension added at the end.
        Dim cc0 = TryCast(cv.Clone, Curve) : If cc0 Is Nothing Then Return
        Dim ccs = Coordinates(cc0)

        ' thêm pl
        If Not String.IsNullOrEmpty(st.Block) AndAlso st.Block.Contains("14") Then
            Dim pl = Tao_Thep.RectangleHelper.FindRotatedRectangle(Coordinates(cc0).OfType(Of Point3d)())
            If pl IsNot Nothing Then cc0 = pl
        End If

        If cc0 Is Nothing Then Return

        ' Exploding, dropping arcs and joining within 2.0 keeps the longest straight chain. On any
        ' failure the previous shape is kept.
        If Not String.IsNullOrEmpty(st.Block) AndAlso (st.Block.Contains("9") OrElse st.Block.Contains("6")) Then
            Try
                Dim cc = DBObjectCollections.ToList(Of Curve)(Mat_Bang_Dam.Curves.Explode(cc0)).RemoveArcs.TryCombine(False, 2.0).
                    OfType(Of Curve).OrderBy(Function(x) Length(x)).LastOrDefault
                If cc IsNot Nothing Then
                    cc0 = cc.Flatten
                End If
            Catch
            End Try
        End If

        ' Ghi chú cho đoạn đầu tiên và cuối cùng khi bo tròn góc
        If Not String.IsNullOrEmpty(st.Block) AndAlso st.Block.Contains("3") Then
            Try
                Dim cd = Coordinates(cc0)
                If cd.Count > 1 Then
                    Dim xmin As Double = cd(0).X, xmax As Double = cd(0).X, ymin As Double = cd(0).Y, ymax As Double = cd(0).Y
                    For Each pi As Point3d In cd
                        If pi.X < xmin Then xmin = pi.X
                        If pi.X > xmax Then xmax = pi.X
                        If pi.Y < ymin Then ymin = pi.Y
                        If pi.Y > ymax Then ymax = pi.Y
                    Next
                    ' theo chiều ngang?
                    If (xmax - xmin) >= (ymax - ymin) Then
                        cc0 = New Line(New Point3d(xmin, cd(0).Y, 0), New Point3d(xmax, cd(0).Y, 0))
                    Else
                        cc0 = New Line(New Point3d(cd(0).X, ymin, 0), New Point3d(cd(0).X, ymax, 0))
                    End If
                End If
            Catch
            End Try
        End If

        Dim cds = Coordinates(cc0)
        If cds.Count > 1 Then
            For i = 0 To cds.Count - 2
                ' Legs shorter than 50 in plan are not dimensioned.
                If Mat_Bang_Dam.Point3dExtensions.Dist2d(cds(i), cds(i + 1)) < 50 Then Continue For
                ThemDim1Doan_Shop(cds(i), cds(i + 1), dimstyleid, lamTronDonVi, cv.ObjectId, ents)
            Next

            ' Thêm dim cho đoạn cắt
            If Not String.IsNullOrEmpty(st.Block) AndAlso st.Block.Contains("14") AndAlso ccs.Count > 1 Then
                ' The cut segment starts at the working vertex nearest the original start. It runs
                ' st.M outward, opposite the original first segment's direction.
                Dim p As Point3d = Mat_Bang_Dam.Point3dExtensions.Near(ccs(0), cds)
                ThemDim1Doan_Shop(p, p + ccs(1).GetVectorTo(ccs(0)).GetNormal() * st.M, dimstyleid, lamTronDonVi, cv.ObjectId, ents)
            End If
        End If

    End Sub

    Private Sub ThemDim1Doan_Shop(p1 As Point3d, p2 As Point3d, dimstyleid As ObjectId,
            lamTronDonVi As Integer, cvId As ObjectId, ents As List(Of Entity))
        ' Nearly coincident points (under 1.0 apart) produce no dimension.
        If Mat_Bang_Dam.Point3dExtensions.Dist2d(p1, p2) < 1.0 Then Return

        ' Placing the dimension line at the midpoint makes it lie on the bar itself.
        Dim dimm As New RotatedDimension(GetAngleTo(p1, p2), p1, p2, MidPointTo(p1, p2), "", dimstyleid)
        dimm.Dimblk1 = ObjectId.Null : dimm.Dimblk2 = ObjectId.Null : dimm.Dimblk = ObjectId.Null
        ' Both dimension lines and both extension lines are suppressed, leaving only the number.
        dimm.Dimsd1 = True : dimm.Dimsd2 = True : dimm.Dimse1 = True : dimm.Dimse2 = True
        dimm.Dimdec = 0
        If lamTronDonVi > 0 Then dimm.Dimrnd = lamTronDonVi
        'Làm cho chữ dim đủ lớn theo đúng chiều cao chữ ghi chú thép trong điều kiện chiều cao chữ ghi chú thép rút gọn >=1mm
        Dim hA As Double = Math.Max(1.0, cao_chu_ghi_chu_thep())
        If hA > 0.001 Then
            dimm.Dimtxt = hA
            If dimm.Dimscale > 0.001 Then dimm.Dimtxt = hA / dimm.Dimscale
        End If
        Tbls.SetLayer(dimm, "LA.DIM")
        ' An empty DimensionText makes AutoCAD show the measured value, rounded by Dimrnd when a
        ' unit is set.
        dimm.DimensionText = ""
        Mat_Bang_Dam.DatabaseExtentstions.ToDatabase(dimm, Nothing, Nothing, -1)

        ' The SL1DK tag links the dimension to its source curve, the same way as the count text.
        Xdatas.AddXdata(dimm, "MIVELIA.TTH.NOTE", "SL1DK", cvId)
        ents.Add(dimm)
    End Sub


End Module
End Namespace
