' Places and tallies rebar symbols in the current AutoCAD drawing. ChenThepKhoangRai inserts a
' scaled block reference at the midpoint of a curve, turns it along the curve and fills in its
' dynamic properties and attributes. ThongKeThepSanNew and its variant read each "thep-loai" block
' into a SteelRegion and group matching regions into SteelInfor entries. They then number the
' marks, fold every "CT" region into one summed entry, and split tapered entries into stepped
' lengths before returning the tally held in a CauKienInfor. TKS2_SXCAD runs the tally and draws a
' table, and ONKR_SXCAD and OFFKR_SXCAD set RANGE on the "thep-loai" blocks of the current space.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports qApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.TongHopBlockSteels
Imports sxcad.Tbls
Imports sxcad.Curs
Imports acCoreDs = Autodesk.AutoCAD.DatabaseServices

Public Class clsThepCoKhoangRai
    ''' <summary>
    ''' Returns the id of the new block reference, or Null when cv is shorter than 5 units or
    ''' blkname is still not found after Khoi_Tao_sxcad. Moc_trai and Moc_phai become L4 and L5.
    ''' moveup is a fraction of ln1's length.
    ''' </summary>
    Public Shared Function ChenThepKhoangRai(cv As Curve, str As String, Moc_trai#, Moc_phai#, ln1 As Line, Tylebanve#, AnHienKhoangRai$, blkname$, Optional moveup# = 0, Optional stname$ = "*") As ObjectId
        ' The function-name variable carries the result, so every path that does not reach
        ' ToDatabase returns Null.
        ChenThepKhoangRai = acCoreDs.ObjectId.Null

        ' xác định xem thép bắt đầu từ đâu đến đâu?
        Dim pStartSteel = InsertSteelBlocks2.GetUpperLeft1(ln1.StartPoint, ln1.EndPoint)

        ' d1 is the distance from the steel's start point to cv, and d2 is the rest of ln1, so D1
        ' + D2 always equals ln1.Length. For example, ln1 300 and d1 120 give d2 180.
        Dim d1 = TimGiaoCat.MinDist(pStartSteel, cv, True)
        Dim d2 = ln1.Length - d1

        ' chỉ chèn thép khi mà đường chia đôi dài hơn 5cm
        If Length(cv) < 5 Then Return acCoreDs.ObjectId.Null

        Dim db = HostApplicationServices.WorkingDatabase
        ' The block definition is looked up by name. If it is missing, Khoi_Tao_sxcad runs once
        ' and the lookup is repeated. A second miss returns Null.
        Dim bid As acCoreDs.ObjectId = Search(db, blkname, TBType.Block)
        If bid = acCoreDs.ObjectId.Null Then
            Khoi_Tao_sxcad()
            bid = Search(db, blkname, TBType.Block)
        End If

        If bid = acCoreDs.ObjectId.Null Then
            Return acCoreDs.ObjectId.Null
        End If

        Using tr = StartTransaction(db)
            ' The current space is opened for write because the new reference is appended to it.
            Dim ms = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' The reference sits at the curve midpoint. Its rotation is the angle of the curve's
            ' first derivative at the point of cv closest to that position.
            Dim br = New BlockReference(Mat_Bang_Dam.Curves.MidPoint(cv), bid)
            Dim vtan = cv.GetFirstDerivative(br.Position.GetClosestPointTo(cv, False))
            br.Rotation = vtan.Angle

            br.ToNorth

            ' The reference is added to the database before Initial, scaling and property writes,
            ' which all act on the stored object.
            ChenThepKhoangRai = br.ToDatabase(tr, ms)

            Dim myAtts = br.Initial(tr, db)

            ' Uniform scaling about the insertion point keeps the midpoint fixed. For example,
            ' Tylebanve 2 doubles the symbol's size.
            br.TransformBy(Matrix3d.Scaling(Tylebanve, br.Position))

            ' L1 and L3 each take half the curve length. For example, a 400-unit curve gives 200
            ' and 200.
            br.SetPros("L1", 0.5 * Length(cv), "L3", 0.5 * Length(cv))
            br.SetPros("L4", Moc_trai, "L5", Moc_phai)
            ' The M1, M2 and M attributes are written only when Moc_trai exceeds 0.001. M repeats
            ' the left value.
            If Moc_trai > 0.001 Then
                br.Attribute("M1", Moc_trai)
                br.Attribute("M2", Moc_phai)
                br.Attribute("M", Moc_trai)
            End If

            ' "%%C" is the AutoCAD code for the diameter sign placed before str. KHT takes stname,
            ' which defaults to "*".
            br.SetAttributes("DKT", "%%C" & str, "KHT", stname)

            Dim p = br.Position
            Dim p1 = p.Polar(br.Rotation, 1000)

            ' xử lý cho đường cắt thép khoảng
            br.SetPros("D1", d1, "D2", d2)

            If moveup > 0 Then
                ' Moves the block along its own Y axis, normalised into world space, by moveup ×
                ' ln1 length. For example, moveup 0.1 with d1 + d2 = 300 gives a 30-unit shift.
                br.TransformBy(Matrix3d.Displacement(moveup * (d1 + d2) * Vector3d.YAxis.TransformBy(br.BlockTransform).GetNormal))
                ' D1 shrinks and D2 grows by the same shift, so their sum stays put. With the
                ' numbers above, 120/180 becomes 90/210.
                br.SetPros("D1", d1 - moveup * (d1 + d2), "D2", d2 + moveup * (d1 + d2))
            End If
            ' RANGE is OFF when blkname.Any("0") holds. Otherwise it takes AnHienKhoangRai.
            br.SetPros("RANGE", If(blkname.Any("0"), "OFF", AnHienKhoangRai))

            ' Nothing written above persists unless this commit is reached.
            tr.Commit()
        End Using
    End Function

    <CommandMethod("TKS2_SXCAD")>
    Public Sub TKS2_SXCAD()
        Dim cls As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 on a new Active_main is False, that form is shown modally and
        ' the command ends without a tally.
        If cls.Kiem_Tra_Ban_Quyen99 = False Then
            acApp.ShowModalDialog(cls)
            Exit Sub
        End If
        Dim Re As System.Windows.MessageBoxResult = System.Windows.MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?",
                                                     "Thống kê thép sàn", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question)
        ' A Yes answer means every numbered steel gets a fresh sequential mark. No keeps existing
        ' marks except empty or "*" ones.
        Dim DanhLaiSoHieu = (Re = System.Windows.MessageBoxResult.Yes)
        ' The component name and count are read from the text boxes of MyCommands._VeTamDanWPF.
        Dim listck = ThongKeThepSanNew(MyCommands._VeTamDanWPF.TenCK.Text, MyCommands._VeTamDanWPF.SoLuongCK.Text, DanhLaiSoHieu)
        ' The table is drawn only when the tally returns at least one item.
        If listck.Any Then
            DrawTable(listck)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty list when nothing is selected. Otherwise it returns ck.ConvertToList,
    ''' including when the transaction fails partway.
    ''' </summary>
    Public Shared Function ThongKeThepSanNew(TenCK$, SoluongCK$, Optional DanhLaiSoHieu As Boolean = True) As List(Of CauKienInfor)
        Dim doc = qApp.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        ' The selection is filtered to lines, polylines, circles, inserts, splines and arcs.
        Dim ids = EDs.Select(ed, 0, "*LINE,CIRCLE,INSERT,SPLINE,ARC")

        If ids.Count = 0 Then Return New List(Of CauKienInfor)

        ' Plans are fetched once and used to find which plan each steel block lies in.
        Dim plans As List(Of Plan) = ed.GetPlans()

        Dim ck As New CauKienInfor With {
                .TenCK = TenCK,
                .SoluongCK = SoluongCK,
                .Steels = New List(Of SteelInfor)
            }

        Dim sis As New List(Of SteelInfor)
        ' The document is locked because entities are opened for write and KHT attributes may be
        ' rewritten.
        Using doc.LockDocument
            Dim db = doc.Database
            Try
                Using tr = db.TransactionManager.StartTransaction
                    ' CT
                    Dim SteelCT As SteelInfor = Nothing
                    ' 1-steel-infor: la list con
                    Dim srs As New List(Of SteelRegion)
                    For Each steelid As ObjectId In ids
                        ' Entities are opened for write so the numbering pass further down can
                        ' change their KHT attributes.
                        Dim steel = TryCast(tr.GetObject(steelid, OpenMode.ForWrite), Entity)
                        If steel Is Nothing Then Continue For
                        Dim bref = TryCast(steel, BlockReference)
                        If bref IsNot Nothing AndAlso bref.RealName.Any("thep-loai") Then
                            ' Takes the first plan whose Coordinates50 contain the block position.
                            ' It is Nothing when none does.
                            Dim pl = plans.FirstOrDefault(Function(x) Mat_Bang_Dam.Coords.Inside(bref.Position, x.Coordinates50))
                            Dim l1 As Line = Nothing, l2 As Line = Nothing
                            ' GetSteelRegion fills l1 and l2 through its arguments as well as
                            ' returning the region.
                            Dim sr = GetSteelRegion(bref, pl, l1, l2, ck)
                            Dim si = sr.SteelInfor
                            si.LEG1 = bref.Property("leg1")
                            si.LEG2 = bref.Property("leg2")
                            si.BlockReference = bref
                            srs.Add(sr)
                            If l1 IsNot Nothing AndAlso l2 IsNot Nothing Then
                                ' Max and Min are the longer and shorter of the two lines. For
                                ' example, 2000 and 1400 give Max 2000 and Min 1400. Distance runs
                                ' from l1's start to l2. These values later decide whether the
                                ' entry is split into tapered lengths.
                                si.Max = Math.Max(l1.Length, l2.Length)
                                si.Min = Math.Min(l1.Length, l2.Length)
                                si.Distance = TimGiaoCat.MinDist(l1.StartPoint, l2, False)

                            End If
                            ' PlanCentroid is the centre of the plan's bounding box and drives the
                            ' numbering order later.
                            If pl IsNot Nothing Then si.PlanCentroid = pl.Boundary.Bounds.Value.MinPoint.MidPointTo(pl.Boundary.Bounds.Value.MaxPoint)
                        Else
                            ' Other entities count only if they carry XData for MIVELIA.VHH.TTH and a
                            ' mark. A missing count means 1, and entries with equal diameter,
                            ' length and mark add their counts together.
                            Dim xds = steel.GetXDataForApplication("MIVELIA.VHH.TTH")
                            If xds IsNot Nothing Then
                                Dim si = SteelInfor.ReadFrom(steel)
                                If si.SH IsNot Nothing AndAlso si.SH <> "" Then
                                    If String.IsNullOrEmpty(si.SL1) Then si.SL1 = "1"
                                    If String.IsNullOrEmpty(si.SLA) Then si.SLA = si.SL1

                                    ' The length is adjusted with the diameter before matching, so
                                    ' stored and compared DAI values are both adjusted.
                                    si.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(si.DAI), ToDouble(si.DK)).ToString

                                    Dim s = sis.FirstOrDefault(
                                            Function(x) x.DK.ToDouble.Eq(si.DK.ToDouble, 0.1) AndAlso x.DAI.ToDouble.Eq(si.DAI.ToDouble, 0.01) AndAlso x.SH = si.SH)

                                    If s Is Nothing Then
                                        sis.Add(si)
                                    Else
                                        ' Counts are strings summed as integers. For example, "3"
                                        ' and "2" become 5, and SLA mirrors the total.
                                        s.SL1 = s.SL1.ToInt + si.SL1.ToInt
                                        s.SLA = s.SL1
                                    End If

                                End If
                            End If
                        End If
                    Next

                    ' cộng thép khoảng rải
                    ' First phân vùng các vùng cần tính toán cộng dồn thép
                    Dim SteelRegionV As IEnumerable(Of SteelRegion) = srs.Where(Function(x) x.Center.StartPoint.Y.Eq(x.Center.EndPoint.Y, 0.1)).OrderBy(Function(x) x.Center.StartPoint.Y).ThenBy(Function(x) x.Center.StartPoint.X)
                    ' SteelRegionV holds regions whose centre line has equal end Y within 0.1,
                    ' ordered by Y then X. SteelRegionH holds those with equal end X, ordered by X
                    ' then Y.
                    Dim SteelRegionH As IEnumerable(Of SteelRegion) = srs.Where(Function(x) x.Center.StartPoint.X.Eq(x.Center.EndPoint.X, 0.1)).OrderBy(Function(x) x.Center.StartPoint.X).ThenBy(Function(x) x.Center.StartPoint.Y)
                    ' Regions in neither group come last, ordered by the lower-left corner of
                    ' their centre line's bounds.
                    Dim SteelRegionOther = srs.Except(SteelRegionV).Except(SteelRegionH).OrderBy(Function(x) x.Center.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Center.Bounds.Value.MinPoint.Y)
                    ' Second điều chỉnh thép 
                    Dim CanSoSanhGiaoCat As Boolean = False And SteelRegionV.Count + SteelRegionH.Count + SteelRegionOther.Count < 5
                    ' Union keeps first occurrences and drops repeats, so each region is handled
                    ' once, in the order V, H, then Other. That order decides which entry later
                    ' matches merge into.
                    For Each sr As SteelRegion In SteelRegionV.Union(SteelRegionH).Union(SteelRegionOther)
                        Dim si = sr.SteelInfor
                        If si.SH.ToUpper = "CT" Then ' Cộng dồn thép khoảng
                            If SteelCT Is Nothing Then ' Không có SteelRegion CT nào
                                ' The first CT region's own SteelInfor becomes the accumulator,
                                ' and its L2 becomes L2 × count. For example, 1200 × 3 gives 3600.
                                SteelCT = si
                                SteelCT.L2 = Math.Round(si.L2.ToDouble * si.SL1.ToDouble, 1).ToString
                            Else ' Có SteelRegion CT 
                                ' Each further CT region adds its L2 × count. For example, 3600 +
                                ' 800 × 2 gives 5200.
                                SteelCT.L2 = Math.Round(SteelCT.L2.ToDouble + si.L2.ToDouble * si.SL1.ToDouble, 1).ToString
                                SteelCT.DAI = SteelCT.L2
                                SteelCT.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(SteelCT.DAI.ToDouble, SteelCT.DK.ToDouble).ToString
                            End If
                        Else ' Gom nhóm thép theo từng nhóm có cùng chiều dài
                            ' Entries match when the RealName or Block is equal, DK is within 0.1,
                            ' DAI is within 0.01, and L1–L7, D, SV, H, R and M are each within 1.
                            ' Buoc counts only when both sides have it. SH must match only when
                            ' marks are not being redone.
                            Dim s = sis.FirstOrDefault(
                                            Function(x) (x.RealName = si.RealName OrElse x.Block = si.Block) _
                                              AndAlso x.DK.ToDouble.Eq(si.DK.ToDouble, 0.1) _
                                              AndAlso x.DAI.ToDouble.Eq(si.DAI.ToDouble, 0.01) _
                                              AndAlso x.L1.ToDouble.Eq(si.L1.ToDouble, 1) _
                                              AndAlso x.L2.ToDouble.Eq(si.L2.ToDouble, 1) _
                                              AndAlso x.L3.ToDouble.Eq(si.L3.ToDouble, 1) _
                                              AndAlso x.L4.ToDouble.Eq(si.L4.ToDouble, 1) _
                                              AndAlso x.L5.ToDouble.Eq(si.L5.ToDouble, 1) _
                                              AndAlso x.L6.ToDouble.Eq(si.L6.ToDouble, 1) _
                                              AndAlso x.L7.ToDouble.Eq(si.L7.ToDouble, 1) _
                                              AndAlso x.D.ToDouble.Eq(si.D.ToDouble, 1) _
                                              AndAlso (String.IsNullOrEmpty(x.Buoc) OrElse String.IsNullOrEmpty(si.Buoc) OrElse x.Buoc.ToDouble.Eq(si.Buoc.ToDouble, 1)) _
                                              AndAlso x.SV.ToDouble.Eq(si.SV.ToDouble, 1) _
                                              AndAlso x.H.ToDouble.Eq(si.H.ToDouble, 1) _
                                              AndAlso x.R.ToDouble.Eq(si.R.ToDouble, 1) _
                                              AndAlso x.M.ToDouble.Eq(si.M.ToDouble, 1) _
                                              AndAlso (DanhLaiSoHieu OrElse x.SH = si.SH)
                                          )

                            ' A matched entry whose Max and Min differ by more than 10 is tapered
                            ' and never absorbs others. The new region then gets its own entry.
                            If s Is Nothing OrElse Not Maths.Eq(s.Max, s.Min, 10) Then
                                sis.Add(si)
                            Else
                                ' A merge collects the block and centre line so the numbering pass
                                ' can reach every block of the group.
                                s.BRS.Add(si.BlockReference)
                                s.LNS.Add(sr.Center)
                                s.SL1 = s.SL1.ToInt + si.SL1.ToInt
                                s.SLA = s.SL1
                            End If
                            If sr.Boundary IsNot Nothing Then
                            End If
                        End If
                    Next

                    ' Sắp xếp lại số hiệu thép
                    If sis.Count > 0 Then
                        ' Entries are numbered left to right, then bottom to top, by their plan
                        ' centre.
                        sis = sis.OrderBy(Function(x) x.PlanCentroid.X).ThenBy(Function(x) x.PlanCentroid.Y).ToList
                        Dim isl As Integer = 0

                        For Each si In sis
                            ' Only entries with at least one block get a number. isl counts just
                            ' those, so XData-only entries keep their SH.
                            If si.BRS IsNot Nothing AndAlso si.BRS.Count > 0 Then
                                isl += 1

                                If DanhLaiSoHieu Then
                                    si.SH = isl.ToString
                                    For Each br In si.BRS
                                        br.Attribute("KHT", si.SH)
                                    Next
                                Else
                                    ' In this mode only missing or "*" marks are replaced, and
                                    ' only blocks still showing "*" are updated.
                                    If String.IsNullOrEmpty(si.SH) OrElse si.SH = "*" Then
                                        si.SH = isl.ToString
                                    End If
                                    For Each br In si.BRS
                                        If br.Attribute("KHT") = "*" Then
                                            br.Attribute("KHT", si.SH)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                        ' The CT total is appended after numbering, so it keeps its CT mark. A
                        ' diameter below 10 switches its Block to "TH.3", and its count is 1 with
                        ' DAI from the summed L2. Because it sits inside the sis.Count check, a
                        ' selection whose only regions are CT yields no CT entry.
                        If SteelCT IsNot Nothing Then
                            If SteelCT.DK.ToDouble < 10 Then SteelCT.Block = "TH.3"
                            SteelCT.SL1 = "1"
                            SteelCT.SLA = "1"
                            SteelCT.DAI = SteelCT.L2
                            SteelCT.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(SteelCT.DAI.ToDouble, SteelCT.DK.ToDouble).ToString
                            sis.Add(SteelCT)
                        End If
                    End If
                    sis = sis.OrderBy(
                        Function(x) x.SH.ToInt).ToList

                    For Each u In sis
                        ' Entries are split only when Max and Min differ by more than 0.1,
                        ' Distance exceeds 100 and Max + Min exceeds 100. All other entries pass
                        ' through unchanged.
                        If Not u.Max.Eq(u.Min, 0.1) AndAlso u.Distance > 100 AndAlso u.Max + u.Min > 100 Then
                            Dim dem = u.SL1.ToInt
                            If dem > 0 Then
                                ' The length step is the taper spread over the count. For example,
                                ' Min 1000, Max 1600 and count 3 give step 200. The pieces are
                                ' then 1000, 1200 and 1400, since 1600 is not below 1599.
                                Dim lstep = (u.Max - u.Min) / dem
                                Dim i = 0
                                While u.Min + i * lstep < u.Max - 1
                                    Dim v As New SteelInfor With {
                                    .Block = u.Block,
                                    .DK = u.DK,
                                    .RealName = u.RealName}

                                    v.M = u.M
                                    v.L1 = u.L1
                                    v.L2 = SteelInfor.Round(u.Min + i * lstep, 1).ToString
                                    v.L3 = u.L3
                                    v.L4 = u.L4
                                    v.L5 = u.L5
                                    v.L6 = u.L6
                                    v.L7 = u.L7
                                    v.D = u.D
                                    v.SL1 = "1"
                                    v.SLA = "1"
                                    ' When the next piece rounds to the same length, the two are
                                    ' merged into one entry with count 2 and the next index is
                                    ' skipped.
                                    If i < dem AndAlso SteelInfor.Round(u.Min + i * lstep, 5) = SteelInfor.Round(u.Min + (1 + i) * lstep, 5) Then
                                        v.SL1 = "2"
                                        v.SLA = "2"
                                        i = i + 1

                                    End If

                                    ' DAI is computed by GetDAI only after L2 and the other sizes
                                    ' have been copied.
                                    v.GetDAI()
                                    i += 1
                                    ' The suffix uses i after the increment, so pieces are marked
                                    ' T1, T2 and so on. A paired piece skips a number. For
                                    ' example, a pair at indices 0 and 1 is marked T2.
                                    v.SH = u.SH & "T" & i.ToString
                                    ck.Steels.Add(v)
                                End While

                            Else
                                ' A zero or unreadable count leaves the tapered entry whole.
                                ck.Steels.Add(u)
                            End If
                        Else
                            ck.Steels.Add(u)
                        End If
                    Next

                    ' The commit keeps the KHT attribute changes made during numbering.
                    tr.Commit()
                End Using
            Catch ex As System.Exception
            End Try
        End Using

        Return ck.ConvertToList
    End Function
    ''' <summary>
    ''' Same flow as ThongKeThepSanNew with these differences: only inserts are read and no XData
    ''' steels are counted. Grouping needs an equal RealName, always compares Buoc and ignores SH.
    ''' Each entry is renumbered by its position, and errors are written to the command line.
    ''' </summary>
    Public Function ThongKeThepSanNew_Chua_Co_Thep_Xdata(TenCK$, SoluongCK$) As List(Of CauKienInfor)
        Dim doc = qApp.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Dim ids = EDs.Select(ed, 0, "*INSERT")

        If ids.Count = 0 Then Return New List(Of CauKienInfor)

        Dim plans As List(Of Plan) = ed.GetPlans()

        Dim ck As New CauKienInfor With {
                .TenCK = TenCK,
                .SoluongCK = SoluongCK,
                .Steels = New List(Of SteelInfor)
            }
        Dim sis As New List(Of SteelInfor)
        Using doc.LockDocument
            Dim db = doc.Database
            Try
                Using tr = db.TransactionManager.StartTransaction
                    ' CT
                    Dim SteelCT As SteelInfor = Nothing
                    ' 1-steel-infor: la list con
                    Dim srs As New List(Of SteelRegion)
                    For Each steelid As ObjectId In ids
                        ' Anything that is not a block reference is skipped.
                        Dim bref = TryCast(tr.GetObject(steelid, OpenMode.ForWrite), BlockReference)
                        If bref Is Nothing Then Continue For
                        Dim ten = bref.RealName
                        If ten.Any("thep-loai") Then
                            Dim pl = plans.FirstOrDefault(Function(x) Mat_Bang_Dam.Coords.Inside(bref.Position, x.Coordinates50))
                            Dim l1 As Line = Nothing, l2 As Line = Nothing
                            Dim sr = GetSteelRegion(bref, pl, l1, l2, ck)
                            Dim si = sr.SteelInfor
                            si.LEG1 = bref.Property("leg1")
                            si.LEG2 = bref.Property("leg2")
                            si.BlockReference = bref
                            srs.Add(sr)
                            If l1 IsNot Nothing AndAlso l2 IsNot Nothing Then
                                si.Max = Math.Max(l1.Length, l2.Length)
                                si.Min = Math.Min(l1.Length, l2.Length)
                                si.Distance = TimGiaoCat.MinDist(l1.StartPoint, l2, False)

                            End If
                            If pl IsNot Nothing Then si.PlanCentroid = pl.Boundary.Bounds.Value.MinPoint.MidPointTo(pl.Boundary.Bounds.Value.MaxPoint)

                        End If
                    Next
                    ' cộng thép khoảng rải
                    ' First phân vùng các vùng cần tính toán cộng dồn thép
                    Dim SteelRegionV As IEnumerable(Of SteelRegion) = srs.Where(Function(x) x.Center.StartPoint.Y.Eq(x.Center.EndPoint.Y, 0.1)).OrderBy(Function(x) x.Center.StartPoint.Y).ThenBy(Function(x) x.Center.StartPoint.X)
                    Dim SteelRegionH As IEnumerable(Of SteelRegion) = srs.Where(Function(x) x.Center.StartPoint.X.Eq(x.Center.EndPoint.X, 0.1)).OrderBy(Function(x) x.Center.StartPoint.X).ThenBy(Function(x) x.Center.StartPoint.Y)
                    Dim SteelRegionOther = srs.Except(SteelRegionV).Except(SteelRegionH).OrderBy(Function(x) x.Center.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Center.Bounds.Value.MinPoint.Y)
                    ' Second điều chỉnh thép 
                    Dim CanSoSanhGiaoCat As Boolean = False And SteelRegionV.Count + SteelRegionH.Count + SteelRegionOther.Count < 5
                    For Each sr As SteelRegion In SteelRegionV.Union(SteelRegionH).Union(SteelRegionOther)
                        Dim si = sr.SteelInfor
                        If si.SH.ToUpper = "CT" Then ' Cộng dồn thép khoảng
                            If SteelCT Is Nothing Then ' Không có SteelRegion CT nào
                                SteelCT = si
                                SteelCT.L2 = Math.Round(si.L2.ToDouble * si.SL1.ToDouble, 1).ToString
                            Else ' Có SteelRegion CT 
                                SteelCT.L2 = Math.Round(SteelCT.L2.ToDouble + si.L2.ToDouble * si.SL1.ToDouble, 1).ToString
                                SteelCT.DAI = SteelCT.L2
                                SteelCT.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(SteelCT.DAI.ToDouble, SteelCT.DK.ToDouble).ToString
                            End If
                        Else ' Gom nhóm thép theo từng nhóm có cùng chiều dài
                            Dim s = sis.FirstOrDefault(Function(x) x.RealName = si.RealName _
                                                       AndAlso x.DK.ToDouble.Eq(si.DK.ToDouble, 0.1) _
                                                      AndAlso x.DAI.ToDouble.Eq(si.DAI.ToDouble, 0.01) _
                                                      AndAlso x.L1.ToDouble.Eq(si.L1.ToDouble, 1) _
                                                      AndAlso x.L2.ToDouble.Eq(si.L2.ToDouble, 1) _
                                                      AndAlso x.L3.ToDouble.Eq(si.L3.ToDouble, 1) _
                                                      AndAlso x.L4.ToDouble.Eq(si.L4.ToDouble, 1) _
                                                      AndAlso x.L5.ToDouble.Eq(si.L5.ToDouble, 1) _
                                                      AndAlso x.L6.ToDouble.Eq(si.L6.ToDouble, 1) _
                                                      AndAlso x.L7.ToDouble.Eq(si.L7.ToDouble, 1) _
                                                      AndAlso x.D.ToDouble.Eq(si.D.ToDouble, 1) _
                                                      AndAlso x.Buoc.ToDouble.Eq(si.Buoc.ToDouble, 1) _
                                                      AndAlso x.SV.ToDouble.Eq(si.SV.ToDouble, 1) _
                                                      AndAlso x.H.ToDouble.Eq(si.H.ToDouble, 1) _
                                                      AndAlso x.R.ToDouble.Eq(si.R.ToDouble, 1) _
                                                      AndAlso x.M.ToDouble.Eq(si.M.ToDouble, 1)
                                                      )
                            ' Tapered entries, with Max and Min more than 10 apart, always start a
                            ' new entry rather than absorbing a match.
                            If s Is Nothing OrElse Not Maths.Eq(s.Max, s.Min, 10) Then
                                sis.Add(si)
                            Else
                                s.BRS.Add(si.BlockReference)
                                s.LNS.Add(sr.Center)
                                s.SL1 = s.SL1.ToInt + si.SL1.ToInt
                                s.SLA = s.SL1
                            End If
                            If sr.Boundary IsNot Nothing Then
                            End If
                        End If
                    Next

                    ' Sắp xếp lại số hiệu thép
                    Dim CanPhanBietThepGiongNhau = False
                    If sis.Count > 0 Then
                        sis = sis.OrderBy(Function(x) x.PlanCentroid.X).ThenBy(Function(x) x.PlanCentroid.Y).ToList

                        For Each si In sis
                            ' The mark is the entry's 1-based position in the centroid order,
                            ' whether or not the entry has blocks.
                            si.SH = (sis.IndexOf(si) + 1).ToString
                            For Each br In si.BRS
                                ' With CanPhanBietThepGiongNhau False, only blocks whose KHT is
                                ' still "*" take the new mark.
                                If CanPhanBietThepGiongNhau OrElse br.Attribute("KHT") = "*" Then
                                    br.Attribute("KHT", si.SH)
                                End If

                            Next
                        Next

                        ' The CT total joins after numbering and keeps its CT mark. It is added
                        ' only when other entries exist.
                        If SteelCT IsNot Nothing Then
                            If SteelCT.DK.ToDouble < 10 Then SteelCT.Block = "TH.3"
                            SteelCT.SL1 = "1"
                            SteelCT.SLA = "1"
                            SteelCT.DAI = SteelCT.L2
                            SteelCT.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(SteelCT.DAI.ToDouble, SteelCT.DK.ToDouble).ToString
                            sis.Add(SteelCT)
                        End If
                    End If
                    ' Unlike ThongKeThepSanNew, entries are not re-sorted by mark before
                    ' splitting, so output follows the centroid order.
                    For Each u In sis
                        If Not u.Max.Eq(u.Min, 0.1) AndAlso u.Distance > 100 AndAlso u.Max + u.Min > 100 Then
                            Dim dem = u.SL1.ToInt
                            If dem > 0 Then
                                ' The step spreads Max − Min over the count. For example, 1000 to
                                ' 1600 over 3 pieces gives 1000, 1200 and 1400.
                                Dim lstep = (u.Max - u.Min) / dem
                                Dim i = 0
                                While u.Min + i * lstep < u.Max - 1
                                    Dim v As New SteelInfor With {
                                    .Block = u.Block,
                                    .DK = u.DK,
                                    .RealName = u.RealName}

                                    v.M = u.M
                                    v.L1 = u.L1
                                    v.L2 = SteelInfor.Round(u.Min + i * lstep, 1).ToString
                                    v.L3 = u.L3
                                    v.L4 = u.L4
                                    v.L5 = u.L5
                                    v.L6 = u.L6
                                    v.L7 = u.L7
                                    v.D = u.D
                                    v.SL1 = "1"
                                    v.SLA = "1"
                                    If i < dem AndAlso SteelInfor.Round(u.Min + i * lstep, 5) = SteelInfor.Round(u.Min + (1 + i) * lstep, 5) Then
                                        v.SL1 = "2"
                                        v.SLA = "2"

                                        i = i + 1

                                    End If

                                    v.GetDAI()
                                    i += 1
                                    ' Marks carry the suffix T1, T2 and so on, and a paired piece
                                    ' skips one number.
                                    v.SH = u.SH & "T" & i.ToString
                                    ck.Steels.Add(v)
                                End While
                            Else
                                ck.Steels.Add(u)
                            End If
                        Else
                            ck.Steels.Add(u)
                        End If
                    Next

                    tr.Commit()
                End Using
            Catch ex As System.Exception
                ' On failure the message goes to the command line, and whatever was collected
                ' before the error is still returned.
                ed.WriteMessage(vbLf & "Lỗi khi thống kê thép: " & ex.Message)
            End Try
        End Using

        Return ck.ConvertToList
    End Function
    ''' <summary>
    ''' Sets RANGE to onOff on every "thep-loai" block in the current space, then reports how many
    ''' were changed.
    ''' </summary>
    Public Shared Sub AnHienTatCaKhoangRai(onOff$)

        ' Lấy tài liệu AutoCAD hiện tại, trả về nếu như không có tài liệu làm việc
        Dim doc = qApp.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return

        Dim ed = doc.Editor

        Dim count As Integer = 0

        Using doc.LockDocument
            Dim db = doc.Database
            Using tr = db.TransactionManager.StartTransaction
                ' If the current space cannot be read as a block table record, the method returns
                ' without any message.
                Dim ms = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                If ms Is Nothing Then
                    tr.Commit()
                    Return
                End If

                For Each id As ObjectId In ms
                    ' Erased objects are not opened, but blocks on locked layers are force-opened
                    ' for write, so they change too.
                    Dim br = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), BlockReference)
                    If br Is Nothing OrElse Not br.RealName.Any("thep-loai") Then Continue For

                    br.SetPros("RANGE", onOff)
                    count += 1
                Next
                tr.Commit()
            End Using
        End Using

        ' Any value other than "ON" is reported as hiding.
        ed.WriteMessage(vbLf & $"Đã {If(onOff = "ON", "hiện", "ẩn")} khoảng rải cho {count} block thép.")
    End Sub

    <CommandMethod("ONKR_SXCAD")>
    Public Sub OnKhoangRai()
        ' Shows the spacing range on all steel blocks in the current space.
        AnHienTatCaKhoangRai("ON")
    End Sub

    <CommandMethod("OFFKR_SXCAD")>
    Public Sub OffKhoangRai()
        ' Hides the spacing range on all steel blocks in the current space.
        AnHienTatCaKhoangRai("OFF")
    End Sub
End Class
