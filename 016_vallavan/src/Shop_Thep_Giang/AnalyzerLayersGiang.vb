' Converts a selected beam drawing into drawn steel segments, concrete zone hatches and bar notes.
' It selects entities by type and layer, using either the form's layer fields or, in Auto mode,
' the default layer lists in Shop_Thep_Dam.Defs. Leaders, curves, blocks and MText are then
' flattened into one list of curve pieces and single-line texts. AnalyzerLayers.GetAnalyzerSTS
' turns that list into steel segments. Those segments are matched with text profiles, split when
' too long, redrawn, framed by hatched zones taken from the member found in the same selection,
' adjusted by HieuChinhSteelGiang and annotated. All of this runs in one transaction that commits
' at the end.
Imports System.Windows.Controls.Primitives
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.PR_Tool
Imports vallavan.sxBasic
Imports vallavan.Shop_Thep_Dam


Namespace Shop_Thep_Giang
Public Module AnalyzerLayersGiang

    ''' <summary>
    ''' Lọc xác định phía thép đầu dầm, phía trên dưới dầm, hoành, nhịp..
    ''' </summary>
    Friend Sub AnalyzerLayerGiang(ByVal _wpf As ShopGiangWPF)
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        ' The form's layer profile text decides the mode. The same flag chooses the layer sources
        ' for selection, segment analysis and text filtering further down.
        Dim isAuto As Boolean = _wpf.LayerProfile.Text.Any("Auto")
        Dim ss As List(Of ObjectId)
        ' Nếu chọn layer để nhận diện Auto thì quét tất toàn phần để gạn lọc
        If Not isAuto Then
            ' Codes 0 and 8 are the DXF group codes for entity type and layer. Each comma-joined
            ' string is therefore a wildcard list of types, or of layer names, to match.
            ss = Mat_Bang_Dam.EDs.Select(Curs.Editor, 0, "INSERT,*LINE,ARC,*TEXT,LEADER,CIRCLE",
                8, String.Join(",",
                        _wpf.LayerBT.Text,
                        _wpf.LayerSteel.Text,
                        _wpf.LayerText.Text,
                        _wpf.LayerSH.Text,
                        _wpf.LayerGhiChu.Text,
                        Goi.Layer))

        Else
            ss = Mat_Bang_Dam.EDs.Select(Curs.Editor, 0, "INSERT,*LINE,ARC,*TEXT,LEADER,CIRCLE",
                8, String.Join(",",
                         String.Join(",", Shop_Thep_Dam.Defs.LayerBT()),
                         String.Join(",", Shop_Thep_Dam.Defs.LayerST()),
                         String.Join(",", Shop_Thep_Dam.Defs.LayerTxts()),
                         String.Join(",", Shop_Thep_Dam.Defs.LayerBT()),
                         String.Join(",", Shop_Thep_Dam.Defs.LayerGC()),
                         Goi.Layer, String.Join(",", Shop_Thep_Dam.Defs.LayerSH())))
        End If


        ' Returns before any transaction opens, so an empty selection changes nothing in the
        ' drawing.
        If ss.Count < 1 Then Return

        ' Every later write goes through this transaction, so nothing reaches the drawing unless
        ' the commit at the end is reached.
        Using tr As Transaction = Curs.Start(Nothing)
            ' The current space is opened for write because the segments, notes, zone outlines and
            ' hatches are all appended to it.
            Dim btr As BlockTableRecord = tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite)
            Dim Collection As New List(Of Entity)

            For Each oid In ss
                Dim ent As Entity = tr.GetObject(oid, OpenMode.ForWrite)
                If ent.IsNN Then

                    ' Leader is itself a Curve, so it must be tested before the generic Curve
                    ' branch. Its vertices are rebuilt as a polyline and exploded into single
                    ' pieces. Each piece takes the leader's layer so that the later layer filters
                    ' can still find it.
                    Dim ldr = TryCast(ent.Clone, Leader)
                    If ldr.IsNN Then
                        ' Them duong duong leader
                        Dim tat As List(Of Point3d) = AnalyzerLayers.GetCoordinates(ldr)
                        If tat.Count > 1 Then
                            Dim lin = Mat_Bang_Dam.Curves.FromVertexs(tat.ToArray)
                            For Each curv1 As Curve In lin.Explode
                                ' Pieces of length 1 or less are discarded, both here and in the
                                ' curve branch.
                                If curv1.Length > 1 Then
                                    curv1.Layer = ldr.Layer
                                    Collection.Add(curv1)
                                End If
                            Next
                        End If
                    Else
                        Dim ss1 = TryCast(ent.Clone, Curve)
                        If ss1.IsNN Then
                            ' Curves on a layer matched by KCS_BORDER that also have colour index
                            ' 1 are skipped entirely.
                            If ss1.Layer.Any("KCS_BORDER") AndAlso ss1.ColorIndex = 1 Then Continue For
                            ' Exploding turns polylines into single segments, so later steps only
                            ' ever see simple pieces.
                            Dim curves As List(Of Curve) = ss1.Explode.ToList(Of Curve)(Nothing)
                            For Each curv1 In curves
                                If curv1.Length > 1 Then
                                    Collection.Add(curv1)
                                End If
                            Next
                        Else
                            Dim blref = TryCast(ent, BlockReference) 'ent is BlockReference
                            If blref.IsNN Then
                                ' Only non-empty DBText survives from a burst block; every other
                                ' block content is dropped.
                                For Each obj In ShopThepExts.BurstDBS(blref)
                                    Dim dbT = TryCast(obj, DBText)
                                    If dbT.IsNN AndAlso Not String.IsNullOrEmpty(dbT.TextString) Then
                                        Collection.Add(dbT)
                                    End If
                                Next
                            Else
                                Dim mtxt = TryCast(ent, MText)
                                If mtxt.IsNN Then
                                    For Each obj In mtxt.Explode
                                        Dim dbT = TryCast(obj, DBText)
                                        If dbT.IsNN AndAlso Not String.IsNullOrEmpty(dbT.TextString) Then
                                            ' Exploded text pieces are given the MText's layer so
                                            ' that the text-layer filter below still matches them.
                                            dbT.Layer = mtxt.Layer
                                            Collection.Add(dbT)
                                        End If
                                    Next
                                Else
                                    Dim txt = TryCast(ent, DBText)
                                    ' Unlike the curves, this is the database-resident text
                                    ' itself, not a clone. Collection therefore mixes existing and
                                    ' in-memory entities.
                                    If txt.IsNN AndAlso Not String.IsNullOrEmpty(txt.TextString) Then Collection.Add(txt)
                                End If
                            End If
                        End If
                    End If
                End If


            Next


            ' Note layers always include the defaults, even in manual mode. This list only drives
            ' the note-line filter that builds ss3.
            Dim lopGhiChu As List(Of String) = _wpf.LayerGhiChu.Text.ConvertToList().Union(Shop_Thep_Dam.Defs.LayerGC()).ToList
            Dim ss2 As List(Of SteelSegment)
            ' Chi duoc đọc co the nhieu layer: ex :  THEP_XXX,...
            If Not isAuto Then
                ss2 = AnalyzerLayers.GetAnalyzerSTS(Collection, _wpf.LayerBT.Text.ConvertToList(),
                        _wpf.LayerSteel.Text.ConvertToList(),
                        _wpf.LayerGhiChu.Text.ConvertToList(),
                        _wpf.LayerText.Text.ConvertToList(),
                        _wpf.LayerSH.Text.ConvertToList())
            Else ' Duoc phep doc hang tu do
                ss2 = AnalyzerLayers.GetAnalyzerSTS(Collection, Shop_Thep_Dam.Defs.LayerBT(), Shop_Thep_Dam.Defs.LayerST(), Shop_Thep_Dam.Defs.LayerTxts(), Shop_Thep_Dam.Defs.LayerGC(), Shop_Thep_Dam.Defs.LayerSH())
            End If
            ' Keeps curves whose type name matches "line" and whose layer equals one of the note
            ' layers.
            Dim ss3 As List(Of Curve) = Collection.ToList(Of Curve)(Function(x) x.GetType.Name.Any("line") AndAlso lopGhiChu.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer)))

            Dim circles As New List(Of Circle)
            ' In manual mode each of the two text boxes counts as one whole layer name, and the
            ' boxes are not split on commas. Auto mode uses the union of the default text and SH
            ' layers.
            Dim lopText As List(Of String) = If(Not isAuto, New List(Of String) From {_wpf.LayerText.Text, _wpf.LayerSH.Text}, Shop_Thep_Dam.Defs.LayerTxts().Union(Shop_Thep_Dam.Defs.LayerSH()).ToList)
            Dim ss5 As List(Of DBText) = Collection.ToList(Of DBText)(Nothing).Where(Function(x) lopText.Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer))).ToList
            ' The circle list is passed in empty.
            Dim tps0 As List(Of PointProfile) = AnalyzerSteels.FindPointProfiles(ss5, ss2, ss3, circles)  ' nhan them loại tròn bỏ qua gạch chéo
            ' The message only informs the user; processing carries on with no profiles.
            If tps0.Count = 0 Then MsgBox("Không tìm thấy Thông tin Text thép. Vui lòng kiểm tra cài đặt Layer phù hợp với bản vẽ!", 0 + MsgBoxStyle.Information, Shop_Thep_Dam.Defs.Caption)
            ' When PrintSteelNote is non-zero, each profile gets a text and a circle drawn at its
            ' position. The circle's radius is the profile's tolerance.
            If Not AnalyzerLayers.PrintSteelNote() = 0 Then
                tps0.Select(Function(x) AnalyzerSteels.GetDBText(x)).ToList.ToDatabase(25)
                tps0.Select(Function(x) New Circle(x.Position, Vector3d.ZAxis, x.Tolerance)).ToList.ToDatabase(6) ' Them vong tron vi tri Do thep tren xa nhau
            End If


            ' xu ly ghep thep quá dài
            Dim lst As New List(Of SteelSegment)
            For Each s4 In ss2 ' Text thep 
                ' Every segment's SteelInfor is read before item selection and splitting, which
                ' depend on it.
                cmdAddSteelManual.ReadWpfFrom(s4.SteelInfor)
            Next

            ' thêm số lượng câu thép tầng trong mục Text
            Dim SLCK As Integer = Math.Max(1, Mat_Bang_Dam.Maths.CInt(Shop_Thep_Dam.MyCommands._ShopGiangWPF.SoluongCK.Text, 1))

            For Each s4 In ss2

                ' Takes the first diameter of the profile with the fewest diameters. Ties keep
                ' their original order because OrderBy is stable. With no profiles, a new
                ' SteelItem is used.
                s4.SteelItem = If(s4.PointProfiles.IsNN AndAlso s4.PointProfiles.Any,
                s4.PointProfiles.OrderBy(Function(x) x.Diameters.Count).FirstOrDefault.Diameters.FirstOrDefault, New SteelItem)
                s4.SteelItem.Update(s4.SteelInfor, s4.Suffix)
                ' MaxSteel values up to 12 are taken as metres and scaled by 1000; larger values
                ' are used as given. For example, 11.7 and 11700 both give a limit of 11700. A bar
                ' is split only when lap splicing (NoiSole) is on, it is longer than the limit and
                ' it has more than one piece.
                If AnalyzerLayers.NoiSole AndAlso s4.Curve.Length > If(CutSteelJig.MaxSteel <= 12, 1000 * CutSteelJig.MaxSteel, CutSteelJig.MaxSteel) AndAlso s4.SteelItem.SL > 1 Then
                    ' And binds tighter than OrElse, so two halves are made when SL is 2, or when
                    ' the checkbox is ticked and SL is 2 or more. Otherwise, an SL above 2 is
                    ' split into three parts.
                    If Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cCatThep50.IsChecked.GetValueOrDefault(False) AndAlso s4.SteelItem.SL >= 2 _
                        OrElse s4.SteelItem.SL = 2 Then
                        Dim _s1 = s4.Clone
                        Dim _s2 = s4.Clone

                        _s1.SteelItem.SL = 0.5 * s4.SteelItem.SL
                        ' The second part takes whatever remains, so the two parts always add up
                        ' to the original SL.
                        _s2.SteelItem.SL = s4.SteelItem.SL - _s1.SteelItem.SL
                        ' The suffixes .1 and .2 keep the split pieces apart in their labels.
                        _s1.SteelItem.Update(_s1.SteelInfor, ".1")
                        _s2.SteelItem.Update(_s2.SteelInfor, ".2")

                        lst.Add(_s1)
                        lst.Add(_s2)
                    ElseIf (s4.SteelItem.SL > 2) Then
                        Dim _s1 = s4.Clone
                        Dim _s2 = s4.Clone
                        Dim _s3 = s4.Clone

                        _s1.SteelItem.SL = 0.333 * s4.SteelItem.SL
                        _s2.SteelItem.SL = 0.333 * s4.SteelItem.SL
                        ' The last part takes the remainder after two shares of 0.333, so the
                        ' three parts still sum to the original SL.
                        _s3.SteelItem.SL = s4.SteelItem.SL - _s1.SteelItem.SL - _s2.SteelItem.SL
                        _s1.SteelItem.Update(_s1.SteelInfor, ".1")
                        _s2.SteelItem.Update(_s2.SteelInfor, ".2")
                        _s3.SteelItem.Update(_s3.SteelInfor, ".3")

                        lst.Add(_s1)
                        lst.Add(_s2)
                        lst.Add(_s3)
                    End If
                Else
                    ' Segments that need no splitting pass through unchanged.
                    lst.Add(s4)
                End If
            Next
            ' hiệu chỉnh số lượng thép
            For Each l In lst
                ' SLA is SL1 parsed with a default of 1, multiplied by SLCK, which is SoluongCK
                ' parsed and clamped to at least 1. For example, SL1 "2" with SoluongCK "3" gives
                ' 6. An unreadable SL1 with SoluongCK "0" gives 1 × 1 = 1.
                l.SteelInfor.SLA = Mat_Bang_Dam.Maths.CInt(l.SteelInfor.SL1, 1) * SLCK
            Next
            ' Upper and lower bars are drawn separately, with opposite Y directions passed to
            ' Draw.
            lst.Where(Function(x) x.IsUp).ToList.Draw(Vector3d.YAxis, tr, btr)
            lst.Where(Function(x) Not x.IsUp).ToList.Draw(-Vector3d.YAxis, tr, btr)


            ' GetExtentsAll starts the box from the first bar, so the origin is not taken in.
            Dim vungThep As Extents3d = Shop_Thep_Dam.ListCurveExt.GetExtentsAll(lst.Select(Function(l) l.Curve).ToList())

            'Vẽ các vùng bê tông theo gói cắt
            Dim _d1000 As Double = SteelItemExts.KhoangCachVungHatch_Dam()
            Dim giang As GiangBT = Nothing
            Dim danhsachgoi As New List(Of Goi)
            ' Zones are built only when the bars span more than 1 unit in both directions. The box
            ' is first grown by AnalyzerLayers.d1000.
            If vungThep.Width > 1 AndAlso vungThep.Height > 1 Then
                vungThep = Utils.GetOffset(vungThep, CDbl(AnalyzerLayers.d1000))
                ' Members are searched for in the original selection, not in the flattened
                ' collection.
                Dim mcls = MienChiuLucExts.GetMienChiuLucs(EDs.ED(), ss)
                If mcls.Any Then
                    ' Prefers a member that has spans and whose centre lies inside the grown bar
                    ' box.
                    Dim dams As List(Of DamBT) = mcls.Where(Function(x) x.Danhsachnhip.Any AndAlso x.Extents.MiddleCenter.Inside(vungThep)).ToList
                    Dim damChon As DamBT = dams.FirstOrDefault(Function(x) x.Extents.MiddleCenter.Inside(vungThep))
                    ' If no member lies inside the box, the member with spans whose centre is
                    ' nearest, measured in 2D, is taken instead.
                    If damChon Is Nothing Then damChon = mcls.Where(Function(x) x.Danhsachnhip.Any).OrderBy(Function(x) x.Extents.MiddleCenter.Dist2d(vungThep.MiddleCenter)).FirstOrDefault
                    If damChon IsNot Nothing AndAlso damChon.Danhsachnhip.IsNN Then
                        Dim Danhsachnhip As New List(Of NhipDam)
                        For Each n In damChon.Danhsachnhip
                            ' Each span is wrapped as NhipGiang so that the GiangBT built next
                            ' works with its own span type.
                            Danhsachnhip.Add(New NhipGiang(n))
                        Next
                        giang = New GiangBT() With {
                            .Danhsachnhip = Danhsachnhip,
                            .Goi = damChon.Goi,
                            .Gois = damChon.Gois
                        }
                        For Each mh In giang.Danhsachnhip
                            ' Only supports flagged IsCot are collected, and only when they are
                            ' present.
                            If mh.Goitrai.IsNN AndAlso mh.Goitrai.IsCot Then danhsachgoi.Add(mh.Goitrai)
                            If mh.Goiphai.IsNN AndAlso mh.Goiphai.IsCot Then danhsachgoi.Add(mh.Goiphai)
                        Next

                        ' Every zone entity is added to the drawing. Only polylines with an area
                        ' above 1 are tagged with xdata, closed and possibly hatched.
                        For Each ent1 In giang.DrawMienChiulucLines(vungThep, _d1000)
                            ent1.ToDatabase(tr, btr)
                            Dim pl As Polyline = TryCast(ent1, Polyline)
                            If pl.IsNN AndAlso pl.Area > 1 Then
                                pl.AddXdata("sxCAD.ShopThep.MCL", "Mien Chiu Luc")
                                pl.Closed = True
                                ' The null-conditional chain treats a missing settings window as
                                ' unchecked, so the hatch is then drawn.
                                If Not (Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF?.bohatch?.IsChecked).GetValueOrDefault(False) Then

                                    Dim htc As New Hatch()
                                    htc.SetHatchPattern(HatchPatternType.PreDefined, "ANSI31")
                                    htc.ColorIndex = 8
                                    htc.PatternScale = SteelItemExts.Ty_le_Hacth_mien_chiu_Luc()
                                    htc.PatternAngle = 0
                                    ' The hatch must already be in the drawing and the transaction
                                    ' before Associative and AppendLoop are set. An associative
                                    ' loop can only refer to the outline's ObjectId once both are
                                    ' in the database.
                                    btr.AppendEntity(htc)
                                    tr.AddNewlyCreatedDBObject(htc, True)
                                    htc.Associative = True
                                    htc.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection() From {pl.ObjectId})
                                    htc.EvaluateHatch(True)
                                End If
                            End If
                        Next
                    End If

                End If
            End If

            ' Runs after drawing and before notes. When no member was found, giang is Nothing and
            ' nothing is adjusted.
            HieuChinhSteelGiang(lst, giang)

            For Each s1 In lst
                With s1
                    If .SteelItem.IsNN Then
                        ' The bar is matched first, and only then is its note built from the
                        ' updated SteelInfor.
                        AnalyzerLayers.FindMatchSteel(.SteelInfor, .Curve)
                        Dim ens As List(Of Entity) = SteelItemExts.TaoGhiChu_fom_Shop_Dam(.SteelInfor, .Curve.ConvertToList(), tr, btr, True, Nothing, True)
                        ' Each note entity stores the segment's middle centre in xdata, which ties
                        ' the note to its bar.
                        ens.ForEach(Sub(x) x.AddXdata("vallaVan.MBT.Connect", "", s1.MiddleCenter))
                    End If
                End With

            Next
            ' The single commit point; an exception earlier discards every change made above.
            tr.Commit()
        End Using

    End Sub

    ' Đầu đọc + Kiểm tra + Hiệu chỉnh
    Private Sub HieuChinhSteelGiang(ByVal sts1 As List(Of SteelSegment), ByVal dam As DamBT)
        ' Adjustment needs a member that has both supports and spans, and the anchorage checkbox
        ' must be on. An indeterminate checkbox counts as on, while a missing form turns
        ' adjustment off.
        If dam Is Nothing Then Return
        If (dam.Gois.IsNN AndAlso dam.Danhsachnhip.IsNN) Then
            Dim wpf As ShopGiangWPF = Shop_Thep_Dam.MyCommands._ShopGiangWPF
            Dim BatTinhNeo As Boolean
            If wpf IsNot Nothing Then
                BatTinhNeo = wpf.cb_tinh_lai_neo.IsChecked.GetValueOrDefault(True)
            Else
                BatTinhNeo = False
            End If
            If Not BatTinhNeo Then Return
            ' Both anchorage values fall back to 40 and 30 when unreadable and are clamped to at
            ' least 1. For example, "0" becomes 1.
            Dim kcNeo As Double = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(wpf.KhoangNEO.Text, 40))
            Dim kcNeoDuoi As Double = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(wpf.KhoangNEOduoi.Text, 30))
            ' This value falls back to 25 when unreadable but, unlike the two above, it is not
            ' clamped.
            Dim MaxNorlazoVe As Double = Mat_Bang_Dam.Maths.CDouble(wpf.NorlazoVeThep.Text, 25)
            AnalyzerLayers.HieuChinhSteel(sts1, dam, kcNeo, kcNeoDuoi, MaxNorlazoVe, True)
        End If
    End Sub

End Module

End Namespace
