Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Partial Module AnalyzerLayers
    ''' <summary>
    ''' The offset comes from the settings form when it is open; otherwise 5000 is used. Fallback
    ''' argument 0 applies to unreadable text.
    ''' </summary>
    Function d5000() As Double
        Return If(IsNN(MyCommands._ShopThepSettingsWPF), Mat_Bang_Dam.Maths.[CInt](MyCommands._ShopThepSettingsWPF.cbOffsetSteel.Text, 0), 5000.0#)
    End Function
    Friend Sub AnalyzerLayer(_ShopThepWPF As ShopThepWPF)
        Khoi_Tao_sxcad()

        ' Auto mode uses the built-in layer lists from Defs; otherwise the layers typed on the
        ' form are used.
        Dim AutoGet = _ShopThepWPF.LayerProfile.Text.Any("Auto")

        Dim nAuto = Not AutoGet

        Dim ents0 = If(nAuto, Mat_Bang_Dam.EDs.Select(Editor, 0, "INSERT,*LINE,ARC,*TEXT,LEADER,CIRCLE", 8, String.Join(",", {_ShopThepWPF.LayerBT.Text, _ShopThepWPF.LayerSteel.Text, _ShopThepWPF.LayerText.Text, _ShopThepWPF.LayerSH.Text, _ShopThepWPF.LayerGhiChu.Text, Goi.Layer})), Mat_Bang_Dam.EDs.Select(Editor, 0, "INSERT,*LINE,ARC,*TEXT,LEADER,CIRCLE", 8, String.Join(",", Defs.LayerBT()) & "," & String.Join(",", Defs.LayerST()) & "," & String.Join(",", Defs.LayerTxts()) & "," & String.Join(",", Defs.LayerBT()) & "," & String.Join(",", Defs.LayerGC()) & "," & Goi.Layer & "," & String.Join(",", Defs.LayerSH())))
        ' An empty selection ends the command before a transaction is opened.
        If ents0.Count < 1 Then Exit Sub

        Using tr = Curs.Start(Nothing)
            Dim btr = CType(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim lstEnts As New List(Of Entity)
            For Each id In ents0
                Dim ent = CType(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If IsNN(ent) Then
                    ' Leaders and curves are cloned before exploding, so the selected objects are
                    ' not altered. Pieces shorter than 1 are discarded as noise.
                    Dim ld = TryCast(ent.Clone(), Leader)
                    If IsNN(ld) Then
                        Dim pts = GetCoordinates(ld)
                        If pts.Count > 1 Then
                            Dim pl = Curves.FromVertexs(pts.ToArray())
                            For Each cx As Curve In Curves.Explode(pl)
                                If Curves.Length(cx) > 1 Then
                                    cx.Layer = ld.Layer
                                    lstEnts.Add(cx)
                                End If
                            Next
                        End If
                    Else
                        Dim cv = TryCast(ent.Clone(), Curve)
                        If IsNN(cv) Then
                            ' Red curves on KCS_BORDER layers are drawing frame, not steel, and
                            ' are skipped.
                            If cv.Layer.Any("KCS_BORDER") AndAlso cv.ColorIndex = 1 Then Continue For
                            Dim cvParts = DBObjectCollections.ToList(Of Curve)(Curves.Explode(cv), Nothing)
                            For Each c1 In cvParts
                                If Curves.Length(c1) > 1 Then lstEnts.Add(c1)
                            Next
                        Else
                            Dim br = TryCast(ent, BlockReference)
                            If IsNN(br) Then
                                For Each o As Object In ShopThepExts.BurstDBS(br)
                                    Dim dbt = TryCast(o, DBText)
                                    If IsNN(dbt) AndAlso Not String.IsNullOrEmpty(dbt.TextString) Then lstEnts.Add(dbt)
                                Next
                            Else
                                Dim mt = TryCast(ent, MText)
                                If IsNN(mt) Then
                                    For Each o As Object In Curves.Explode(mt)
                                        Dim dbt = TryCast(o, DBText)
                                        If IsNN(dbt) AndAlso Not String.IsNullOrEmpty(dbt.TextString) Then
                                            ' Exploded text loses its layer, so the MText layer is
                                            ' copied back for the layer filters below.
                                            dbt.Layer = mt.Layer
                                            lstEnts.Add(dbt)
                                        End If
                                    Next
                                Else
                                    Dim dbt = TryCast(ent, DBText)
                                    If IsNN(dbt) AndAlso Not String.IsNullOrEmpty(dbt.TextString) Then lstEnts.Add(dbt)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            Dim LayerGhiChu0 = _ShopThepWPF.LayerGhiChu.Text.ConvertToList().Union(Defs.LayerGC()).ToList()
            Dim LayerTexts0 = If(nAuto, {_ShopThepWPF.LayerText.Text, _ShopThepWPF.LayerSH.Text}.ToList(), Defs.LayerTxts().Union(Defs.LayerSH()).ToList)

            Dim STS0 = If(nAuto, GetAnalyzerSTS(lstEnts, _ShopThepWPF.LayerBT.Text.ConvertToList, _ShopThepWPF.LayerSteel.Text.ConvertToList, _ShopThepWPF.LayerGhiChu.Text.ConvertToList, _ShopThepWPF.LayerText.Text.ConvertToList, _ShopThepWPF.LayerSH.Text.ConvertToList), GetAnalyzerSTS(lstEnts, Defs.LayerBT(), Defs.LayerST(), Defs.LayerTxts(), Defs.LayerGC(), Defs.LayerSH()))
            ' Line-type curves on note layers serve as label leaders when matching text to bars.
            Dim ents As List(Of Curve) = DBObjectCollections.ToList(Of Curve)(lstEnts, Function(x) x.GetType().Name.Any("line") AndAlso LayerGhiChu0.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer)))
            Dim drops As New List(Of Circle)
            Dim dbts = DBObjectCollections.ToList(Of DBText)(lstEnts, Nothing).Where(Function(x) LayerTexts0.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer))).ToList()

            Dim pps As List(Of PR_Tool.PointProfile) = FindPointProfiles(dbts, STS0, ents, drops)
            ' An empty result only warns; the command still continues with the bars it found.
            If pps.Count = 0 Then MsgBox("Không tìm thấy Thông tin Text thép. Vui lòng kiểm tra cài đặt Layer phù hợp với bản vẽ!", MsgBoxStyle.Information, Defs.Caption)
            If PrintSteelNote() Then
                DBObjectCollections.ToDatabase(pps.Select(Function(x) GetDBText(x)).ToList, 25)
                DBObjectCollections.ToDatabase(pps.Select(Function(x) New Circle(x.Position, Vector3d.ZAxis, x.Tolerance)).ToList, 6)
            End If

            Dim STSN As New List(Of SteelSegment)
            For Each st In STS0
                ReadWpfFrom(st.SteelInfor)
            Next
            ' slck is at least 1 so totals never drop to zero.
            Dim slck = Math.Max(1, Mat_Bang_Dam.Maths.[CInt](MyCommands._ShopThepWPF.SoluongCK.Text, 1))
            For Each st In STS0
                ' With no matched text profile the bar gets an empty item. Otherwise it uses the
                ' first diameter of the profile that lists the fewest diameters.
                st.SteelItem = If(Not IsNN(st.PointProfiles) OrElse Not st.PointProfiles.Any, New SteelItem(), st.PointProfiles.OrderBy(Function(x) x.Diameters.Count).FirstOrDefault.Diameters.FirstOrDefault)
                st.SteelItem.Update(st.SteelInfor, st.Suffix)

                ' MaxSteel up to 12 is read as metres and scaled, e.g. 11.7 becomes 11700; larger
                ' values are taken as length units directly.
                If NoiSole AndAlso Curves.Length(st.Curve) > If(CutSteelJig.MaxSteel <= 12, 1000.0# * CutSteelJig.MaxSteel, CutSteelJig.MaxSteel) AndAlso st.SteelItem.SL > 1 Then
                    ' AndAlso binds tighter than OrElse, so halving happens when (the 50% option
                    ' is ticked and SL >= 2) or when SL = 2.
                    If MyCommands._ShopThepSettingsWPF.cCatThep50.IsChecked.GetValueOrDefault(False) = True AndAlso st.SteelItem.SL >= 2 OrElse st.SteelItem.SL = 2 Then
                        Dim st1 = st.Clone()
                        Dim st2 = st.Clone()
                        st1.SteelItem.SL = st.SteelItem.SL * 0.5
                        ' st2 takes the remainder so the two counts add back to the original SL,
                        ' e.g. 4 splits into 2 + 2.
                        st2.SteelItem.SL = st.SteelItem.SL - st1.SteelItem.SL
                        st1.SteelItem.Update(st1.SteelInfor, ".1")
                        st2.SteelItem.Update(st2.SteelInfor, ".2")
                        STSN.Add(st1)
                        STSN.Add(st2)
                    ElseIf st.SteelItem.SL > 2 Then
                        Dim st1 = st.Clone()
                        Dim st2 = st.Clone()
                        Dim st3 = st.Clone()
                        st1.SteelItem.SL = st.SteelItem.SL * 0.333
                        st2.SteelItem.SL = st.SteelItem.SL * 0.333
                        ' st3 takes whatever st1 and st2 leave, so the three counts always add
                        ' back to SL.
                        st3.SteelItem.SL = st.SteelItem.SL - st1.SteelItem.SL - st2.SteelItem.SL
                        st1.SteelItem.Update(st1.SteelInfor, ".1")
                        st2.SteelItem.Update(st2.SteelInfor, ".2")
                        st3.SteelItem.Update(st3.SteelInfor, ".3")
                        STSN.Add(st1)
                        STSN.Add(st2)
                        STSN.Add(st3)
                    End If
                Else
                    STSN.Add(st)
                End If
            Next
            For Each st In STSN
                ' Total count = count per beam × number of beams, e.g. SL1 "3" with slck 2 gives
                ' "6".
                st.SteelInfor.SLA = CStr(Mat_Bang_Dam.Maths.[CInt](st.SteelInfor.SL1, 1) * slck)
            Next
            Draw(STSN.Where(Function(x) x.IsUp).ToList, Vector3d.YAxis, tr, btr)
            Draw(STSN.Where(Function(x) Not x.IsUp).ToList, -Vector3d.YAxis, tr, btr)

            ' GetExtentsAll starts the box from the first bar, so the origin is not taken in.
            Dim e3d As Extents3d = GetExtentsAll(STSN.Select(Function(st) st.Curve).ToList())
            Dim space = KhoangCachVungHatch_Dam()

            Dim mcl As New DamBT
            Dim list44 As New List(Of Goi)
            ' Force zones are searched only when the bars have a real extent in both directions.
            ' The box is grown by d1000 so nearby beam data is still found.
            If e3d.Width > 1 AndAlso e3d.Height > 1 Then
                e3d = e3d.GetOffset(CDbl(d1000))
                Dim MCLDam = GetMienChiuLucs(EDs.ED(), ents0)
                If MCLDam.Any Then
                    Dim mcls = MCLDam.Where(Function(x) x.Danhsachnhip.Any AndAlso x.Extents.MiddleCenter.Inside(e3d)).ToList
                    mcl = mcls.FirstOrDefault(Function(x) x.Extents.MiddleCenter.Inside(e3d))
                    ' With no zone centred inside the box, the zone whose centre is nearest is
                    ' used.
                    If mcl Is Nothing Then mcl = MCLDam.Where(Function(x) x.Danhsachnhip.Any).OrderBy(Function(x) x.Extents.MiddleCenter.Dist2d(e3d.MiddleCenter)).FirstOrDefault
                    If IsNN(mcl) Then
                        For Each nh In mcl.Danhsachnhip
                            If IsNN(nh.Goitrai) AndAlso nh.Goitrai.IsCot Then
                                list44.Add(nh.Goitrai)
                            End If
                            If IsNN(nh.Goiphai) AndAlso nh.Goiphai.IsCot Then
                                list44.Add(nh.Goiphai)
                            End If
                        Next

                        For Each m In mcl.DrawMienChiulucLines(e3d, space)
                            ' The polyline must be in the database before the hatch loop can
                            ' reference its ObjectId.
                            m.ToDatabase(tr, btr)
                            Dim pl = TryCast(m, Polyline)
                            If IsNN(pl) AndAlso pl.Area > 1 Then
                                Xdatas.AddXdata(pl, "vallaVan.ShopThep.MCL", "Mien Chiu Luc")
                                pl.Closed = True
                                Dim skipHatch As Boolean = MyCommands._ShopThepSettingsWPF IsNot Nothing AndAlso MyCommands._ShopThepSettingsWPF.bohatch IsNot Nothing AndAlso MyCommands._ShopThepSettingsWPF.bohatch.IsChecked.HasValue AndAlso MyCommands._ShopThepSettingsWPF.bohatch.IsChecked.Value
                                If Not skipHatch Then
                                    Dim hats As New Hatch
                                    hats.SetHatchPattern(HatchPatternType.PreDefined, "ANSI31")
                                    hats.ColorIndex = 8
                                    hats.PatternScale = Ty_le_Hacth_mien_chiu_Luc()
                                    hats.PatternAngle = 0
                                    ' An associative hatch must be appended to the block and
                                    ' transaction before AppendLoop.
                                    btr.AppendEntity(hats)
                                    tr.AddNewlyCreatedDBObject(hats, True)
                                    hats.Associative = True
                                    hats.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection From {pl.ObjectId})
                                    hats.EvaluateHatch(True)
                                End If
                            End If
                        Next

                    End If
                End If
            End If

            ' The anchorage correction runs on the already drawn copies. FindMatchSteel then
            ' re-derives the shape and lengths from the corrected geometry before the notes are
            ' written.
            HieuChinhSteel(STSN, mcl)
            For Each st In STSN
                If IsNN(st.SteelItem) Then
                    FindMatchSteel(st.SteelInfor, st.Curve)
                    Dim ents10 = TaoGhiChu_fom_Shop_Dam(st.SteelInfor, st.Curve.ConvertToList, tr, btr, True, Nothing, True)
                    ' st.MiddleCenter is the midpoint before the bar was displaced, so each note
                    ' links back to the source bar's position.
                    ents10.ForEach(Sub(x) Xdatas.AddXdata(x, "vallaVan.MBT.Connect", "", st.MiddleCenter))
                End If
            Next
            tr.Commit()
        End Using
    End Sub
    Public Sub HieuChinhSteel(sts1 As List(Of SteelSegment), dam As DamBT)
        If dam Is Nothing Then Exit Sub
        ' Both the supports list and the spans list are required.
        If Not IsNN(dam.Gois) OrElse Not IsNN(dam.Danhsachnhip) Then Exit Sub
        Dim khongTinhLaiNeo As Boolean = True
        ' khongTinhLaiNeo stays True when the form is missing, so nothing is recalculated. An
        ' indeterminate checkbox gives Not Nothing = Nothing, which becomes False, so
        ' recalculation does run.
        If IsNN(MyCommands._ShopThepWPF) Then khongTinhLaiNeo = (Not MyCommands._ShopThepWPF.cb_tinh_lai_neo.IsChecked).GetValueOrDefault()
        If khongTinhLaiNeo Then Exit Sub
        ' Ratios are clamped to at least 1. Defaults are 40 for top bars, 30 for bottom bars and
        ' 25 for cover.
        Dim khoangcachneo = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepWPF.KhoangNEO.Text, 40))
        Dim khoangcachneoduoi = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepWPF.KhoangNEOduoi.Text, 30))
        Dim NorlazoVeThep = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepWPF.NorlazoVeThep.Text, 25)
        HieuChinhSteel(sts1, dam, khoangcachneo, khoangcachneoduoi, NorlazoVeThep, True)
    End Sub
    Public Sub HieuChinhSteel(sts1 As List(Of SteelSegment), dam As DamBT, N_tren As Double, N_duoi As Double, NorlazoVeThep As Double, checkname As Boolean)
        For Each st As SteelSegment In sts1
            Dim Inserc = Curves.Coordinates(st.Curve)
            ' With checkname, only segments whose Block matches ".6", ".9" or ".2" are reworked;
            ' every other shape keeps its vertices.
            If IsNN(st.SteelItem) AndAlso IsNN(st.Curve) AndAlso (Not checkname OrElse st.SteelInfor.Block.Any(".6", ".9", ".2")) Then
                Try

                    ' A bar with fewer than three vertices gets an outline from its bounds with a
                    ' 1-unit downward leg at each end. The support logic below then always has a
                    ' corner and a hook point to move on both sides.
                    If Inserc.Count < 3 Then
                        Inserc = New Point3dCollection From {st.Curve.Bounds.Value.TopLeft - Vector3d.YAxis, st.Curve.Bounds.Value.TopLeft, st.Curve.Bounds.Value.MaxPoint, st.Curve.Bounds.Value.MaxPoint - Vector3d.YAxis}
                    End If
                    Dim mdst = If(st.IsUp, N_tren, N_duoi)

                    'Neo -> tinh lai diem dau cuoi
                    If Inserc.Count = 3 Then
                        Dim pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X < st.Curve.Bounds.Value.MiddleCenter.X - 1).ToList
                        If pts.Count = 1 Then
                            Inserc.Insert(0, Inserc(0) - Vector3d.YAxis)
                        End If
                        pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X > st.Curve.Bounds.Value.MiddleCenter.X - 1).ToList
                        If pts.Count = 1 Then
                            Inserc.Add(Inserc(Inserc.Count - 1) - Vector3d.YAxis)
                        End If
                    End If

                    ' The code below assumes index 0 is the left end and the last index is the
                    ' right end.
                    If Inserc(0).X > Inserc.Last().X Then Inserc = Inserc.Reverse()
                    ' The left end takes the first support whose X range, widened by the cover on
                    ' both sides, contains the bar's leftmost X. The right end below takes the
                    ' last such support.
                    Dim dend As Goi = dam.Gois.FirstOrDefault(Function(gg) Mat_Bang_Dam.Maths.Inside(st.Curve.Bounds.Value.MinPoint.X, gg.Extents.MinPoint.X - NorlazoVeThep, gg.Extents.MaxPoint.X + NorlazoVeThep))
                    Dim co_goi_dau As Boolean = False
                    If IsNN(dend) Then
                        co_goi_dau = True
                        Dim pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X < dend.Extents.MaxPoint.X).ToList
                        If pts.Count = 2 Then
                            ' These edits touch only the local copies in pts; Inserc keeps the
                            ' real vertices until the branch below rewrites them.
                            pts(0) = New Point3d(dend.Extents.MinPoint.X + NorlazoVeThep, pts(0).Y, 0)
                            pts(1) = New Point3d(dend.Extents.MinPoint.X + NorlazoVeThep, pts(1).Y, 0)
                            Dim vv As Vector3d = pts(1).GetVectorTo(pts(0)).GetNormal()
                            Dim LmAdd As Double = mdst * st.SteelInfor.DK
                            ' Anchorage is LmAdd = ratio × diameter, e.g. 40 × 20 = 800. If that
                            ' fits between the support's right face and the bar's inner corner
                            ' (support width minus cover), the hook is dropped and the bar ends
                            ' straight at that distance. Otherwise the hook leg takes the rest,
                            ' e.g. a 300 support with 25 cover gives 275 straight and a 525 leg.
                            If LmAdd < dend.Extents.MaxPoint.X - pts(1).X Then
                                Inserc(1) = Inserc(1).MatchX(dend.Extents.MaxPoint.X - LmAdd, 0)
                                Inserc.RemoveAt(0)
                            Else
                                Inserc(0) = Inserc(1) + vv * (LmAdd - (dend.Extents.MaxPoint.X - pts(1).X))
                                Inserc(0) = New Point3d(dend.Extents.MinPoint.X + NorlazoVeThep, Inserc(0).Y, 0)
                                Inserc(1) = New Point3d(dend.Extents.MinPoint.X + NorlazoVeThep, Inserc(1).Y, 0)
                            End If
                        End If
                    Else
                        ' Without a column support, the bar snaps to a non-column left support of
                        ' a span within 3 × cover, moved inward by the cover.
                        If dam.Danhsachnhip.Count > 0 Then
                            Dim nhip As NhipDam = dam.Danhsachnhip.FirstOrDefault(Function(x) IsNN(x.Goitrai) AndAlso Not x.Goitrai.IsCot AndAlso Maths.Eq(x.Goitrai.Xvalue, Inserc(0).X, 3 * NorlazoVeThep))
                            If IsNN(nhip) Then
                                co_goi_dau = True
                                If Maths.Eq(Inserc(0).X, nhip.Goitrai.Xvalue, 3 * NorlazoVeThep) Then
                                    Inserc(0) = New Point3d(nhip.Goitrai.Xvalue + NorlazoVeThep, Inserc(0).Y, 0)
                                End If
                                If Maths.Eq(Inserc(1).X, nhip.Goitrai.Xvalue, 3 * NorlazoVeThep) Then
                                    Inserc(1) = New Point3d(nhip.Goitrai.Xvalue + NorlazoVeThep, Inserc(1).Y, 0)
                                End If
                            End If
                        End If

                    End If

                    Dim dendp As Goi = dam.Gois.LastOrDefault(Function(gg) Mat_Bang_Dam.Maths.Inside(st.Curve.Bounds.Value.MaxPoint.X, gg.Extents.MinPoint.X - NorlazoVeThep, gg.Extents.MaxPoint.X + NorlazoVeThep))
                    Dim co_goi_phai As Boolean = False
                    If IsNN(dendp) Then
                        co_goi_phai = True
                        Dim pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X > dendp.Extents.MinPoint.X).ToList
                        If pts.Count = 2 Then
                            pts(0) = New Point3d(dendp.Extents.MaxPoint.X - NorlazoVeThep, pts(0).Y, 0)
                            pts(1) = New Point3d(dendp.Extents.MaxPoint.X - NorlazoVeThep, pts(1).Y, 0)
                            Dim vv As Vector3d = pts(0).GetVectorTo(pts(1)).GetNormal()
                            Dim LmAdd As Double = mdst * st.SteelInfor.DK
                            ' Mirror of the left end: a straight end if the anchorage fits inside
                            ' the right support, otherwise the last leg takes the remainder.
                            If LmAdd < pts(1).X - dendp.Extents.MinPoint.X Then
                                Inserc(Inserc.Count - 2) = Inserc(Inserc.Count - 2).MatchX(dendp.Extents.MinPoint.X + LmAdd, 0)
                                Inserc.RemoveAt(Inserc.Count - 1)
                            Else
                                Inserc(Inserc.Count - 1) = Inserc(Inserc.Count - 2) + (LmAdd - (pts(1).X - dendp.Extents.MinPoint.X)) * vv
                                Inserc(Inserc.Count - 1) = New Point3d(dendp.Extents.MaxPoint.X - NorlazoVeThep, Inserc(Inserc.Count - 1).Y, 0)
                                Inserc(Inserc.Count - 2) = New Point3d(dendp.Extents.MaxPoint.X - NorlazoVeThep, Inserc(Inserc.Count - 2).Y, 0)
                            End If
                        End If
                    Else
                        If dam.Danhsachnhip.Count > 0 Then
                            Dim nhip As NhipDam = dam.Danhsachnhip.FirstOrDefault(Function(x) IsNN(x.Goiphai) AndAlso Not x.Goiphai.IsCot AndAlso Maths.Eq(x.Goiphai.Xvalue, Inserc(Inserc.Count - 1).X, 3 * NorlazoVeThep))
                            If IsNN(nhip) Then
                                co_goi_phai = True

                                If Maths.Eq(Inserc(Inserc.Count - 1).X, nhip.Goiphai.Xvalue, 3 * NorlazoVeThep) Then
                                    Inserc(Inserc.Count - 1) = New Point3d(nhip.Goiphai.Xvalue - NorlazoVeThep, Inserc(Inserc.Count - 1).Y, 0)
                                End If
                                If Maths.Eq(Inserc(Inserc.Count - 2).X, nhip.Goiphai.Xvalue, 3 * NorlazoVeThep) Then
                                    Inserc(Inserc.Count - 2) = New Point3d(nhip.Goiphai.Xvalue - NorlazoVeThep, Inserc(Inserc.Count - 2).Y, 0)
                                End If
                            End If
                        End If

                    End If

                    ' An end with no support found loses its hook point, so only supported ends
                    ' keep a bent leg.
                    If Not co_goi_dau AndAlso Inserc.Count >= 4 Then
                        Inserc.RemoveAt(0)
                    End If
                    If Not co_goi_phai AndAlso Inserc.Count >= 3 Then
                        Inserc.RemoveAt(Inserc.Count - 1)
                    End If

                    ' Only this call writes the new vertices back. An AutoCAD exception logs the
                    ' error and moves on to the next bar; any other exception type propagates.
                    Coords.[Set](st.Curve, Inserc, Nothing)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    EDs.WriteLine(ex.ToString(), "")
                End Try

            End If
        Next
    End Sub
    Public Sub HieuChinhSteel0(sts1 As List(Of SteelSegment), gois As List(Of Goi))
        Dim khongTinhLaiNeo As Boolean = True
        If IsNN(MyCommands._ShopThepWPF) Then khongTinhLaiNeo = (Not MyCommands._ShopThepWPF.cb_tinh_lai_neo.IsChecked).GetValueOrDefault()
        If khongTinhLaiNeo Then Exit Sub
        Dim khoangcachneo = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepWPF.KhoangNEO.Text, 40))
        Dim khoangcachneoduoi = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepWPF.KhoangNEOduoi.Text, 30))
        For Each st As SteelSegment In sts1

            ' Unlike HieuChinhSteel, supports are matched without a cover margin and hooks are
            ' only lengthened, never shortened or removed.
            If IsNN(st.SteelItem) AndAlso IsNN(st.Curve) AndAlso st.SteelInfor.Block.Any(".6", ".9") Then
                Try
                    Dim Inserc = Curves.Coordinates(st.Curve)
                    ' A bar without a hook has nothing to anchor and is skipped.
                    If Inserc.Count < 3 Then Continue For
                    If Inserc(0).X > Inserc.Last().X Then Inserc = Inserc.Reverse()
                    Dim mdst = If(st.IsUp, khoangcachneo, khoangcachneoduoi)

                    Dim dend As Goi = gois.FirstOrDefault(Function(gg) Mat_Bang_Dam.Maths.Inside(st.Curve.Bounds.Value.MinPoint.X, gg.Extents.MinPoint.X, gg.Extents.MaxPoint.X))
                    If IsNN(dend) Then
                        Dim pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X < dend.Extents.MaxPoint.X).ToList
                        If pts.Count = 2 Then
                            Dim vv As Vector3d = pts(1).GetVectorTo(pts(0)).GetNormal()
                            Dim LmAdd As Double = mdst * st.SteelInfor.DK
                            ' The leg is lengthened only when the existing leg plus the embedded
                            ' straight length falls short of the anchorage.
                            If pts(0).Dist2d(pts(1)) + dend.Extents.MaxPoint.X - pts(1).X < LmAdd Then
                                Inserc(0) = Inserc(1) + vv * (LmAdd - (dend.Extents.MaxPoint.X - pts(1).X))
                            End If
                        End If
                    End If
                    Dim dendp As Goi = gois.FirstOrDefault(Function(gg) Mat_Bang_Dam.Maths.Inside(st.Curve.Bounds.Value.MaxPoint.X, gg.Extents.MinPoint.X, gg.Extents.MaxPoint.X))
                    If IsNN(dendp) Then
                        Dim pts = Inserc.OfType(Of Point3d).Where(Function(x) x.X > dendp.Extents.MinPoint.X).ToList
                        If pts.Count = 2 Then
                            Dim vv As Vector3d = pts(0).GetVectorTo(pts(1)).GetNormal()
                            If pts(0).Dist2d(pts(1)) + pts(1).X - dendp.Extents.MinPoint.X < mdst * st.SteelInfor.DK Then
                                Inserc(Inserc.Count - 1) = Inserc(Inserc.Count - 2) + (mdst * st.SteelInfor.DK - (pts(1).X - dendp.Extents.MinPoint.X)) * vv
                            End If
                        End If
                    End If
                    Coords.[Set](st.Curve, Inserc, Nothing)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    EDs.WriteLine(ex.ToString(), "")
                End Try

            End If
        Next
    End Sub


    Function PrintSteelNote() As Double
        Return CDbl(If(IsNN(MyCommands._ShopThepSettingsWPF), MyCommands._ShopThepSettingsWPF.cbDrawAnalyzeResult.Text.IsTrue(), False))
    End Function

    Public Function GetAnalyzerSTS(ents As List(Of Entity), LayerBT As List(Of String), LayerSteel As List(Of String), LayerGhiChu As List(Of String), LayerText As List(Of String), Layersh As List(Of String)) As List(Of SteelSegment)
        Dim _cvsLayerBTs As List(Of Curve) = DBObjectCollections.ToList(Of Curve)(ents, Nothing).Where(Function(x) LayerBT.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer)) AndAlso Curves.Length(x) > 1).ToList()
        Dim cvsBT As List(Of Curve) = _cvsLayerBTs.Where(Function(x) Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, 1)).OrderBy(Function(x) x.StartPoint.Y).ToList()
        cvsBT.AddRange(GenerateBTs(Editor, Nothing))
        Dim _CurveSteelLayers As List(Of Curve) = DBObjectCollections.ToList(Of Curve)(ents, Nothing).Where(Function(x) LayerSteel.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer))).OrderBy(Function(x) -Curves.Length(x)).ToList()
        Dim cvsAll As List(Of Curve) = _CurveSteelLayers.Where(Function(x) Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, 1)).OrderBy(Function(x) x.StartPoint.Y).ToList()
        Dim cvsM As List(Of Curve) = _CurveSteelLayers.Except(cvsAll).ToList()
        Dim STS0 As New List(Of SteelSegment)

        Dim dframes As New List(Of Curve)
        For Each cv In cvsAll
            ' Connected non-horizontal pieces become the legs of this horizontal seed. Seeds are
            ' processed longest first because _CurveSteelLayers is sorted that way.
            Dim SC = FindConnected(cv, cvsM.Except(dframes), 1)
            If Not SC.Contains(cv) Then SC.Add(cv)
            Dim BTD = SC.Where(Function(x) Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, 0.1)).OrderBy(Function(x) -Curves.Length(x)).FirstOrDefault
            ' The same longest horizontal can be reached from several seeds; dframes keeps each
            ' one to a single segment.
            If BTD Is Nothing OrElse dframes.Contains(BTD) Then Continue For

            ' The nearest beam lines above and below frame the bar. IsUp is set only when both
            ' exist: the bar counts as top if it lies above their mid-height.
            Dim BTU = cvsBT.Where(Function(x) x.MidPoint().Y > BTD.MidPoint().Y).OrderBy(Function(x) x.MidPoint().Dist2d(BTD.MidPoint())).FirstOrDefault
            Dim BTH = cvsBT.Where(Function(x) x.MidPoint().Y < BTD.MidPoint().Y).OrderBy(Function(x) x.MidPoint().Dist2d(BTD.MidPoint())).FirstOrDefault
            Dim st As New SteelSegment With {
                    .Elevation = BTD.MidPoint().Y,
                    .CVS = New List(Of Curve),
                    .CVMax = BTD,
                    .CBTUp = BTU,
                    .CBTDown = BTH,
                    .SteelInfor = New SteelInfor
                }

            For Each c In SC
                ' Clones are collected because RemoveArcs extends curves in place, and the
                ' selected entities must stay unchanged.
                If Not st.CVS.Any(Function(x) InsertSteelsAuto.Eq(x, c, 1)) Then st.CVS.Add(c.Clone)
            Next
            ' The longest chain after combining is kept; if nothing combines, the horizontal piece
            ' alone is used.
            st.Curve = Curves.TryCombine(RemoveArcs(st.CVS, 0.1), False, 1).OfType(Of Curve)().OrderBy(Function(x) Curves.Length(x)).LastOrDefault
            If st.Curve Is Nothing Then st.Curve = BTD
            st.CurveFull = CType(st.Curve.Clone(), Curve)
            ' CurveFull keeps the unflattened shape; Curve is the flattened copy used from here
            ' on.
            st.Curve = Flatten(st.CurveFull)
            If IsNN(BTU) AndAlso IsNN(BTH) Then
                st.IsUp = BTD.MidPoint().Y > 0.5 * (BTU.StartPoint.Y + BTH.StartPoint.Y)
            End If
            STS0.Add(st)
            dframes.Add(BTD)
        Next
        Return STS0

    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Draw(stsup As List(Of SteelSegment), vector As Vector3d, tr As Transaction, btr As BlockTableRecord)
        Dim nextch% = 0
        Dim MoveVector As Vector3d = d5000() * vector
        Dim dd = vector.Y / Maths.Abs(vector.Y)
        Dim i% = 0

        Dim extFull As New List(Of Extents3d)
        ' Bars are grouped by elevation rounded to 20, e.g. 1234 becomes 1240. dd mirrors the
        ' order, so upward rows run from low to high and shorter first, and downward rows run the
        ' other way.
        For Each grp In stsup.OrderBy(Function(x) dd * RoundStep(x.Elevation, 10, 1)).ThenBy(Function(x) Curves.Length(x.Curve) * dd).GroupBy(Function(x) RoundStep(x.Elevation, 20, 1))
            Dim ee As New List(Of Extents3d)
            i% = nextch
            For Each g In grp
                ' The collision box is padded by the larger of 0.1 × d1000 (100 by default) and
                ' one eighth of the bar height.
                Dim ext = Extents3dExt.GetOffset(g.Curve.Bounds.Value, Math.Max(CDbl(0.1 * d1000), 0.125 * g.Curve.Bounds.Value.Height()))
                ' Each bar in a group retries from the group's first row and moves one row (d1000)
                ' further out until its box clears every box placed so far.
                nextch = i
                Dim vtf As Vector3d = MoveVector + CType(nextch * d1000 * vector, Vector3d)
                Do While ee.Any(Function(x) CBool(InsideXY(Move(ext, vtf), x, CDbl(0.1 * d1000)))) OrElse extFull.Any(Function(x) CBool(InsideXY(Move(ext, vtf), x, CDbl(0.1 * d1000))))
                    nextch += 1
                    vtf = MoveVector + CType(nextch * d1000 * vector, Vector3d)
                Loop

                ' A database-resident curve is cloned so that the moved copy, not the source bar,
                ' ends up at the offset position.
                If Not g.Curve.ObjectId.IsNull Then g.Curve = CType(g.Curve.Clone(), Curve)
                FindMatchSteel(g.SteelInfor, g.Curve)
                g.SteelInfor.SaveTo(g.Curve)
                ' This is recorded before the displacement on purpose; see the Xdata link in
                ' AnalyzerLayer.
                g.MiddleCenter = g.Curve.MidPoint()
                g.Curve.TransformBy(Matrix3d.Displacement(vtf))
                Tbls.SetLayer(g.Curve, "LA.TC")
                g.Curve.ToDatabase(tr, btr)
                ext = Extents3dExt.GetOffset(g.Curve.Bounds.Value, Math.Max(CDbl(0.1 * d1000), 0.125 * g.Curve.Bounds.Value.Height()))
                extFull.Add(ext)
                ee.Add(ext)
            Next
            ' Each elevation group starts on a fresh row beyond the last one used.
            nextch += 1
        Next
    End Sub
    Public Sub Draw(stsup As Dictionary(Of Double, List(Of List(Of Curve))), vector As Vector3d, tr As Transaction, btr As BlockTableRecord)
        Dim nextch% = 0
        Dim i% = 0

        Dim MoveVector As Vector3d = d5000() * vector

        Dim extln As New List(Of Extents3d)

        For Each g In stsup.OrderBy(Function(v) v.Key * vector.Y)
            i% = nextch
            Dim e3d As New Extents3d()
            Dim ee As New List(Of Extents3d)
            For Each s In g.Value
                Dim e3d0 = GetExtents(s)
                ' Within one level, a set overlapping an earlier set in X moves one row further
                ' out.
                If ee.Any(Function(x) CBool(InsideX(e3d0, x, CDbl(d1000)))) Then nextch += 1
                ee.Add(e3d0)
                ' The level's first set starts its box, so the origin is not taken in.
                If ee.Count = 1 Then e3d = e3d0 Else e3d.AddExtents(e3d0)

                Dim vtf As Vector3d = MoveVector + CType(nextch * d1000 * vector, Vector3d)

                For Each x0 In s
                    If Not x0.ObjectId.IsNull Then x0 = x0.Clone
                    x0.TransformBy(Matrix3d.Displacement(vtf))
                    x0.ToDatabase(tr, btr)
                Next
            Next

            nextch += 1

            ' When this level does not overlap earlier levels in X, the next level restarts one
            ' row after this level's first row instead of stacking further.
            If i% > 0 AndAlso Not extln.Any(Function(x) CBool(InsideX(e3d, x, CDbl(d1000)))) Then
                nextch = i + 1
            End If
            extln.Add(e3d)
        Next
    End Sub
End Module
End Namespace
