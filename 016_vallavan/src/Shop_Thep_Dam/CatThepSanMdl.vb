' Cuts selected rebar into pieces no longer than CutSteelJig.MaxSteel and redraws each piece with
' its note, joint dimension or coupler; the rebar may be drawn as steel blocks or as curves
' carrying saved steel data. CutPolyline_auto gathers regions through GetSteelRegions and finds
' support points for each bar. It then rotates the bar horizontal with its region's Matrix3d and
' hands it to CatCapThanhThep. CatCapThanhThep splits multi-count bars through GomthepSan, cuts
' them as top or bottom steel and writes the pieces. It then turns every entity newer than its
' starting EntLast back by the inverse matrix. Settings come from CutSteelJig and, when it is
' open, MyCommands._ShopThepSanWPF.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong
Imports vallavan.PR_Tool
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Module CatThepSanMdl
    ''' <summary>
    ''' Runs the whole command in order: style setup, selection, region building, top/bottom choice,
    ''' per-bar cutting, and finally erasure of the cut originals in a separate transaction.
    ''' </summary>
    Friend Sub CutPolyline_auto(v As Boolean)
        Dim filedayStr = $"{Return_App_Path()}Data\FontDay.dwg"
        LayToanBobanve(filedayStr, True, True, True)
        Khoi_Tao_sxcad()
        Dim cao_chu = cao_chu_ghi_chu_thep()
        ' The dimension style name is the SYS_DIMSTYLE_SXC prefix followed by cao_chu as text;
        ' CatCapThanhThep and DimThanhThep look the style up by this same name.
        Khoi_Tao_Dim_Style_Htext(cao_chu)
        Dim dimStyleName = SYS_DIMSTYLE_SXC & cao_chu
        ' MaxSteel is normalised to millimetres. A value under 1 is replaced by 11.7, and any
        ' value up to 12 is read as metres, so 11.7 becomes 11700.
        If CutSteelJig.MaxSteel < 1.0 Then CutSteelJig.MaxSteel = 11.7
        ' A value above 12, such as the 11700 left by an earlier run, is kept as is, so repeated
        ' runs do not scale it again.
        If CutSteelJig.MaxSteel <= 12 Then CutSteelJig.MaxSteel *= 1000
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        InitContents()
        AddLayer(db, LA_DEF, False, 8, "CONTINUOUS", False)

        ' DXF code 0 filters by entity type: INSERT picks block references and *LINE picks any
        ' type ending in LINE, such as LINE or LWPOLYLINE. An empty selection ends the command
        ' before anything is drawn.
        Dim idsBlockThep As List(Of ObjectId) = Mat_Bang_Dam.EDs.Select(ed, 0, "INSERT,*LINE")
        If idsBlockThep.Count = 0 Then Exit Sub
        Dim SteelRegions = GetSteelRegions(idsBlockThep)
        ' A region is dropped only when DK is under 8 and DAI is under MaxSteel at the same time;
        ' DK 6 with DAI 15000 survives here, though the loop below still skips it if it is
        ' block-based.
        SteelRegions.RemoveAll(Function(x) Mat_Bang_Dam.Maths.CDouble(x.SteelInfor.DK, 0) < 8 AndAlso Mat_Bang_Dam.Maths.CDouble(x.SteelInfor.DAI, 0) < CutSteelJig.MaxSteel)
        If SteelRegions.Count = 0 Then Exit Sub
        Dim IsUp As Boolean = True
        ' With AskIsUp False, the side comes from the plan containing the first region's centre,
        ' and the dialog is used only when no such plan is found.
        Dim AskIsUp As Boolean = False
        If AskIsUp Then
            Dim kq = lhMSG.MSG.Show($"Thanh thép thuộc mặt bằng Trên hay Dưới?",
         Defs.Caption, "Trên", "Dưới", "Exit")
            If kq = "Exit" Then Exit Sub
            IsUp = If(kq = "Trên", True, False)
        Else
            Dim _Plans = ed.GetPlans(Nothing)
            ' With no plans the message is written and control then falls to the dialog in the
            ' Else branch below.
            If _Plans.Count = 0 Then EDs.WriteLine($"Không xác định được mặt bằng thép tại vị trí đã chọn. Vui lòng kiểm tra lại!", Defs.Caption)
            If _Plans.Count > 0 Then
                ' Only SteelRegions(0) is tested, so every bar in this run gets the same IsUp
                ' value.
                Dim foundPlan As Plan = _Plans.FirstOrDefault(Function(x) Mat_Bang_Dam.Coords.Inside(SteelRegions(0).Center.MiddleCenter, x.Coordinates50))
                If foundPlan.IsNN Then
                    Call foundPlan.GenerateEdgeBoundaries()
                    IsUp = foundPlan.IsUp
                Else
                    Dim kq = lhMSG.MSG.Show($"Thanh thép thuộc mặt bằng Trên hay Dưới?",
                Defs.Caption, "Trên", "Dưới", "Exit")
                    ' Choosing Exit ends the command before any bar is cut or erased.
                    If kq = "Exit" Then Exit Sub
                    IsUp = If(kq = "Trên", True, False)
                End If
            Else
                Dim kq = lhMSG.MSG.Show($"Thanh thép thuộc mặt bằng Trên hay Dưới?",
                Defs.Caption, "Trên", "Dưới", "Exit")
                If kq = "Exit" Then Exit Sub
                IsUp = If(kq = "Trên", True, False)
            End If
        End If
        ' BTs holds clones of curves on LA_BT and serves as the direct intersection targets.
        ' DictBTs groups the support circles from GenerateBT by direction and is used only when
        ' intersection gives fewer than two points.
        Dim idsBT As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*LINE", 8, LA_BT)
        Dim BTs As List(Of Curve) = GroupObjects.Clone(Of Curve)(idsBT, Nothing)
        Dim DictBTs As Dictionary(Of Line, List(Of Curve)) = GroupObjects.GroupByDirection(GenerateBT(ed), 500)

        Dim DoDaiNoi As Integer = 1000
        ' Notes are circles, texts and dimensions on the note layers that carry xdata registered
        ' as MIVELIA.TTH.NOTE. DXF group code -3 selects xdata and 1001 gives the application name.
        Dim ownerkeys As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8,
                                                           LA_DIM & "," & LA_TEXT & "," & LA_KHAC,
                                                           -3, 1001, "MIVELIA.TTH.NOTE")

        Dim steelSegments = New List(Of SteelSegment)
        Dim segCurves = New List(Of Curve)
        Dim segDictKR As New Dictionary(Of Curve, List(Of Point3d))
        Dim segDictDamBT As New Dictionary(Of Curve, DamBT)

        For Each stRegion As SteelRegion In SteelRegions
            ' Block-based regions are skipped when either DK is under 8 or DAI is under MaxSteel,
            ' which is stricter than the RemoveAll filter; curve-based regions go on to cutting.
            If Not stRegion.SteelInfor.BlockReference.IsNN AndAlso
                (Mat_Bang_Dam.Maths.CDouble(stRegion.SteelInfor.DK, 0) < 8 OrElse
                 Mat_Bang_Dam.Maths.CDouble(stRegion.SteelInfor.DAI, 0) < CutSteelJig.MaxSteel) Then Continue For

            Dim centerLine As Line = stRegion.Center
            stRegion.MidPoint = centerLine.MidPoint
            ' ang is measured between the points InsertSteelBlocks2.GetLowerLeft and GetUpperRight
            ' give for the centre line's ends. Unless it is within 0.1 of 0, π or 2π, Matrix3d
            ' rotates by its negative about the midpoint so the bar lies along X; a bar at 30° is
            ' rotated by -30°.
            Dim ang = GetAngleTo(InsertSteelBlocks2.GetLowerLeft(centerLine.StartPoint, centerLine.EndPoint), InsertSteelBlocks2.GetUpperRight(centerLine.StartPoint, centerLine.EndPoint))
            If Not Maths.Eq(ang, 0, 0.1) AndAlso Not Maths.Eq(ang, Math.PI, 0.1) AndAlso Not Maths.Eq(ang, 2 * Math.PI, 0.1) Then
                stRegion.Matrix3d = Matrix3d.Rotation(-ang, Vector3d.ZAxis, stRegion.MidPoint)
            End If

            If stRegion.Boundary.IsNN Then stRegion.Boundary.TransformBy(stRegion.Matrix3d)
            Dim vt = centerLine.GetAsVector
            'Tim BT cho thanh thep nay
            Dim xl = New Line(centerLine.StartPoint - vt * DoDaiNoi, centerLine.EndPoint + vt * DoDaiNoi)
            Dim targetPoint3dCollection = New List(Of Point3d)
            ' Xlines are always kept as candidates. Other curves are kept when CanIntersectsWith
            ' reports a hit within 0.51, and any exception counts as a miss.
            Dim xxx = BTs.Where(Function(x)
                                    If TypeOf x Is Xline Then Return True
                                    Try
                                        Return x.CanIntersectsWith(xl, 0.51)
                                    Catch
                                        Return False
                                    End Try
                                End Function).ToList

            ' Intersections are computed only with two or more candidates; with one or none the
            ' list stays empty and the fallback below runs.
            If xxx.Count > 1 Then
                targetPoint3dCollection = Curves.IntersectWith(xl, xxx, Intersect.OnBothOperands, 0.001)
            End If

            ' RemoveDuplicate is called with 10 so near-coincident support points count once
            ' before the count test.
            targetPoint3dCollection = targetPoint3dCollection.RemoveDuplicate(10)

            'Nếu không tìm được giao điểm
            If (targetPoint3dCollection.Count < 2) AndAlso DictBTs.Count > 0 Then
                Dim DictBTs_x = (From itembt In DictBTs
                         Where xl.GetAsVector.IsParallelTo(itembt.Key.GetAsVector, New Tolerance(0.1, 0.1))
                         Order By MinDist(stRegion.Center.MiddleCenter, itembt.Key, False)).ToList
                If DictBTs_x.Count = 0 Then
                    DictBTs_x = (From itembt In DictBTs
                             Where Not xl.GetAsVector.IsPerpendicularTo(itembt.Key.GetAsVector, New Tolerance(0.1, 0.1))
                             Order By MinDist(stRegion.Center.MiddleCenter, itembt.Key, False)).ToList
                End If

                If DictBTs_x.Count > 0 Then
                    Dim itembt As KeyValuePair(Of Line, List(Of Curve)) = DictBTs_x.FirstOrDefault

                    targetPoint3dCollection = (From z In itembt.Value Select z.MiddleCenter.GetClosestPointTo(itembt.Key, True)).ToList
                End If
            End If

            targetPoint3dCollection = targetPoint3dCollection.RemoveDuplicate(10)
            ' Block-based regions arrive here without a curve, because GetSteelRegions sets
            ' SteelInfor.Curve only for curve entities, so the bar shape is drawn from the block's
            ' data and then placed.
            Dim BTx As Curve = stRegion.SteelInfor.Curve
            If BTx Is Nothing Then
                Dim steelInfor01 = stRegion.SteelInfor.ToTTSteelInfor
                BTx = steelInfor01.DrawCurve()
                Dim bl1 As BlockReference = stRegion.SteelInfor.BlockReference
                ' For TH.6 blocks with positive X scale, the drawn shape is moved so its point
                ' (L2/2, L1) lands on the centre line's midpoint. It is then mirrored across the
                ' plane through that midpoint's X with normal along X, which flips it left to
                ' right.
                If steelInfor01.Block.ToUpper = "TH.6" AndAlso bl1.IsNN AndAlso bl1.ScaleFactors.X > 0 Then
                    Dim pi01 = New Point3d(Mat_Bang_Dam.Maths.CDouble(steelInfor01.L2, 0) / 2, Mat_Bang_Dam.Maths.CDouble(steelInfor01.L1, 0), 0)
                    BTx.TransformBy(Matrix3d.Displacement(pi01.GetVectorTo(centerLine.MidPoint)))
                    BTx.TransformBy(Matrix3d.Mirroring(New Plane(
                            New Point3d(centerLine.MidPoint.X, 0, 0), Vector3d.XAxis)))
                Else
                    Dim L1 As Double = Mat_Bang_Dam.Maths.CDouble(steelInfor01.L1, 0)
                    Dim L2 As Double = Mat_Bang_Dam.Maths.CDouble(steelInfor01.L2, 0)
                    Dim pi01 = New Point3d(L2 / 2, L1, 0)
                    ' pi02 reflects the centre midpoint through the block position: position
                    ' (100,200) and midpoint (150,260) give (50,140). That point is taken into the
                    ' rotated frame, or kept as is if TransformBy throws, and the shape's (L2/2,
                    ' L1) point is moved onto it.
                    Dim pi02 = New Point3d(2 * bl1.Position.X - centerLine.MidPoint.X, 2 * bl1.Position.Y - centerLine.MidPoint.Y, 0)
                    Dim pi03 As Point3d
                    Try
                        pi03 = pi02.TransformBy(stRegion.Matrix3d)
                    Catch
                        pi03 = pi02
                    End Try
                    BTx.TransformBy(Matrix3d.Displacement(pi01.GetVectorTo(pi03)))
                End If

                stRegion.SteelInfor.Curve = BTx
            Else
                ' A curve-based bar already holds a clone made by GetSteelRegions, so it only
                ' needs rotating into the region's frame.
                BTx.TransformBy(stRegion.Matrix3d)
            End If
            If BTx.IsNN Then
                ' Bars are kept left to right in the rotated frame; the cutting and dimension
                ' steps below compare StartPoint.X with EndPoint.X on the same rule.
                If BTx.StartPoint.X > BTx.EndPoint.X Then BTx.ReverseCurve()
                segCurves.Add(BTx)
                Dim xCurveBack As Curve = CType(BTx.Clone, Curve)
                xCurveBack.TransformBy(stRegion.Matrix3d.Inverse)
                ' segDictKR keeps the support points as found, before the rotation below, since
                ' Select builds a new list. segDictDamBT starts each bar at Nothing so the lookup
                ' passed to CatCapThanhThep always finds its key.
                segDictKR.Add(BTx, targetPoint3dCollection)
                segDictDamBT.Add(BTx, Nothing)
                If targetPoint3dCollection.Count > 1 Then
                    targetPoint3dCollection = targetPoint3dCollection.Select(Function(p) p.TransformBy(stRegion.Matrix3d)).ToList
                    ' Support points are rotated into the bar's frame before GetMienChiuLucCCs
                    ' builds the DamBT records; only the first record is used.
                    Dim mcLS As List(Of DamBT) = GetMienChiuLucCCs(ed, targetPoint3dCollection, True)
                    If mcLS.Count > 0 Then
                        Dim mc As DamBT = mcLS.Item(0)
                        segDictDamBT(BTx) = mc
                        ' HieuChinhSteel gets a one-item list holding a segment built from this
                        ' bar, and returns at once unless the shop form is open with
                        ' cb_tinh_lai_neo checked.
                        Dim sts1 As New SteelSegment With {
                            .Curve = BTx,
                            .IsUp = IsUp,
                            .SteelItem = stRegion.SteelInfor.ToSteelItem,
                            .SteelInfor = stRegion.SteelInfor.Clone}
                        'Hieu chinh kr cua sts1
                        HieuChinhSteel({sts1}.ToList, mc)
                    End If
                End If

                Try
                    ' The DamBT passed is Nothing when fewer than two support points were found or
                    ' no record was built. Only AutoCAD runtime exceptions are caught, so a bar
                    ' that fails this way is printed to debug output and the loop goes on.
                    Call CatCapThanhThep({BTx}, segDictDamBT(BTx), stRegion, IsUp, SteelRegions, ownerkeys, dimStyleName, steelSegments)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Debug.Print(ex.ToString)
                End Try


            End If
        Next

        Dim delLineBackSelected As Boolean = True
        If delLineBackSelected Then
            'select Line con sót lại
            ownerkeys = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8,
                    LA_DIM & "," & LA_TEXT & "," & LA_KHAC,
                    -3, 1001, "MIVELIA.TTH.NOTE")
            Using tr As Transaction = Curs.Start(Nothing)
                Dim btr1 = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                For Each id01 In idsBlockThep
                    ' The last argument forces entities on locked layers open for write, so bars
                    ' there can still be erased.
                    Dim ent = CType(tr.GetObject(id01, OpenMode.ForWrite, False, True), Entity)
                    Dim cv = TryCast(ent, Curve)
                    If cv.IsNN Then
                        ' Data is read back from the entity itself, so the test below uses the
                        ' saved DK and DAI rather than the region's copy.
                        Dim steelInfor01 = SteelInfor.ReadFrom(cv)

                        ' Originals are erased only when the diameter is at least 8 and DAI is
                        ' strictly greater than MaxSteel, so a bar exactly MaxSteel long is kept.
                        ' Selected entities that are not curves are erased only when they are
                        ' block-based regions that were cut above.
                        If Mat_Bang_Dam.Maths.CDouble(steelInfor01.DK, 0) >= 8 AndAlso Mat_Bang_Dam.Maths.CDouble(steelInfor01.DAI, 0) > CutSteelJig.MaxSteel Then
                            XoaGhiChu(id01, tr, btr1, ownerkeys)
                            cv.Erase(True)
                        End If
                    Else
                        ' Non-curve entities are matched by the ObjectId GetSteelRegions stored; a
                        ' block whose region survived the RemoveAll filter near the top is erased
                        ' here.
                        If SteelRegions.Any(Function(r) r.ObjectId = id01) Then ent.Erase(True)
                    End If
                Next

                ' All erasures commit together, after every bar has already been redrawn by
                ' CatCapThanhThep in its own transactions.
                tr.Commit()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Draws the cut pieces of the bars in curvethep inside one transaction, working in the
    ''' region's rotated frame. When dam is Nothing, Lans is empty and DimThanhThep is not called.
    ''' ss lists the note ids handed to XoaGhiChu, and sts is passed through to the cutting
    ''' routines.
    ''' </summary>
    Private Sub CatCapThanhThep(curvethep() As Curve, dam As DamBT, st01 As SteelRegion, isUp As Boolean, sts0 As List(Of SteelRegion), ss As List(Of ObjectId), dimStyleName As String, sts As List(Of SteelSegment))
        Dim _db As Database = Curs.Database
        ' Defaults apply when the shop form is closed: spacing 500, member name S1 and count 1.
        ' The form's count is floored at 1, and an empty name falls back to S1.
        Dim oldKC As Integer = 500
        Dim TenCK = "S1"
        Dim SoLuongCK As Integer = 1
        If IsNN(MyCommands._ShopThepSanWPF) Then
            oldKC = CInt(Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.KhoangCach2Thep.Text, 0))
            SoLuongCK = Math.Max(1, Mat_Bang_Dam.Maths.CInt(MyCommands._ShopThepSanWPF.SoLuongCK.Text, 1))
            TenCK = MyCommands._ShopThepSanWPF.TenCK.Text
            If String.IsNullOrEmpty(TenCK) Then TenCK = "S1"
        End If

        Using tr As Transaction = Curs.Start(Nothing)
            Dim btr = CType(tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' EntLast is captured before anything is drawn. At the end, every entity in the
            ' current space with a larger handle, which covers what this transaction added, is
            ' turned back by the inverse of the region's matrix.
            Dim id01 = Autodesk.AutoCAD.Internal.Utils.EntLast()
            Dim steels = New List(Of PointProfile)
            For Each junk As Curve In curvethep
                If IsNN(st01.SteelInfor.BlockReference) Then
                    ' Block-based bars with SL1 over 1 and longer than MaxSteel move up by oldKC
                    ' plus half their height. With oldKC 500 and a straight bar of height 0 that
                    ' is +500, and the copy GomthepSan later moves by -500 lands on the original
                    ' line.
                    Dim MoveOldKC As Double = If(Mat_Bang_Dam.Maths.CInt(st01.SteelInfor.SL1, 0) > 1 AndAlso junk.Length > CutSteelJig.MaxSteel,
                                                        oldKC + (0.5 * junk.Bounds.Value.Height), 0)
                    If Not MoveOldKC = 0 Then
                        junk.TransformBy(Matrix3d.Displacement(New Vector3d(0, MoveOldKC, 0)))
                    End If
                End If

                If st01 Is Nothing Then
                Else
                    Dim selectedSteelInfor As SteelInfor = st01.SteelInfor.Clone
                    ' Bars without DK get no PointProfile, so later lookups for them fall back to
                    ' a placeholder.
                    If String.IsNullOrEmpty(selectedSteelInfor.DK) Then Continue For
                    ' For block-based bars longer than MaxSteel, A is doubled and stored back as
                    ' text, so "200" becomes "400".
                    If Not String.IsNullOrEmpty(selectedSteelInfor.A) AndAlso
                        IsNN(st01.SteelInfor.BlockReference) AndAlso
                        junk.Length > CutSteelJig.MaxSteel Then selectedSteelInfor.A = CStr(Mat_Bang_Dam.Maths.CDouble(selectedSteelInfor.A, 0) * 2)
                    selectedSteelInfor.Curve = junk

                    ' The profile's Tolerance is half of DK, so DK 16 gives 8; its Curve is what
                    ' later lookups compare polylines against.
                    steels.Add(New PointProfile With {.Position = junk.MidPoint,
                           .SteelInfor = selectedSteelInfor, .Tolerance = 0.5 * selectedSteelInfor.DK.ToDouble(0)})
                End If

            Next


            ' Cast throws InvalidCastException if any bar is not a Polyline, so every curve
            ' reaching this point must be one.
            Dim polylines As List(Of Polyline) = curvethep.Cast(Of Polyline).ToList
            ' The top and bottom branches differ only in the cutting routine and support list:
            ' CatthanhthepTren with CacMienlucTren, or CatthanhthepDuoi with CacMienlucDuoi. The
            ' bottom branch also visits pieces sorted by MidPoint.X.
            If isUp Then
                Dim el = If(isUp, polylines, New List(Of Polyline))
                For Each it As Polyline In el
                    If it.StartPoint.X > it.EndPoint.X Then it.ReverseCurve()
                Next
                ' GomthepSan returns one group per bar and may append a shifted copy; it adds the
                ' copy's profile to steels through ByRef.
                Dim plss As List(Of List(Of Polyline)) = GomthepSan(el, steels)
                For Each pls As List(Of Polyline) In plss
                    ' Originals in the database that lie within 1 unit of a group polyline are
                    ' erased along with their notes. Clones that were never added have a null
                    ' ObjectId and are skipped.
                    For Each junk As Curve In curvethep
                        If junk.IsErased Then Continue For


                        If pls.Any(Function(ff) MinDist(junk.MidPoint, ff, False) < 1.0) AndAlso
                            Not junk.ObjectId.IsNull Then
                            junk.Erase(True)
                            XoaGhiChu(junk.ObjectId, tr, btr, ss)

                        End If
                    Next
                    ' One SteelItem is built per polyline; a polyline with no profile gets a
                    ' placeholder with SL1 1, SH ??? and DK 1.
                    Dim Rebars As New List(Of SteelItem)
                    For Each pl As Polyline In pls
                        Dim st = steels.FirstOrDefault(Function(z) z.SteelInfor.Curve = pl)
                        If st Is Nothing Then st = New PointProfile With
                                    {.SteelInfor = New SteelInfor With
                                    {.SL1 = "1", .SH = "???", .DK = "1"}}
                        Rebars.Add(st.SteelInfor.ToSteelItem)

                    Next
                    Dim Lans As List(Of Mienchiuluc) = If(IsNN(dam), dam.CacMienlucTren,
                                                                     New List(Of Mienchiuluc)
                                                                    )
                    ' In LienTucMode the continuous cutter runs and Lans is not passed.
                    ' OverLapSteel goes through CInt, which rounds half to even, so 40.5 becomes
                    ' 40.
                    Dim objectss = If(CutSteelLienTucMdl.LienTucMode, CutSteelLienTucMdl.CatThanhThepLienTuc(pls, Rebars,
                                                        CInt(CutSteelJig.OverLapSteel), sts),
                                                        CatThanhthep.CatthanhthepTren(pls, Lans, Rebars,
                                                        CInt(CutSteelJig.OverLapSteel), sts))

                    Dim ps01 As PointProfile = steels.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(0))

                    Dim stex As SteelRegion = If(st01, sts0.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(0)))
                    Dim xKRTs As New List(Of Curve)
                    ' SH00 starts from the first bar's SH. The loop assumes each list in objectss
                    ' lines up by index with pls, so for the GomthepSan copy at index 1 it
                    ' switches to that copy's profile and SH.
                    Dim SH00 = ps01.SteelInfor.SH
                    For Each objects As List(Of Polyline) In objectss
                        Dim index As Integer = objectss.IndexOf(objects)
                        If index > 0 AndAlso index < pls.Count Then
                            Dim ps02 = steels.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(index))
                            If ps02.IsNN Then
                                ps01 = ps02
                                SH00 = ps02.SteelInfor.SH
                            End If
                        End If
                        ' k counts pieces so that only the first and last in a list get support
                        ' dimensions.
                        Dim k As Integer = 0
                        For Each lr1 As Polyline In objects
                            SetLayer(lr1, "LA.TC")
                            If lr1.StartPoint.X > lr1.EndPoint.X Then lr1.ReverseCurve()
                            lr1.ToDatabase(tr, btr)

                            If ps01.IsNN Then
                                ps01.SteelInfor.CauKien = TenCK
                                If String.IsNullOrEmpty(ps01.SteelInfor.SL1) Then ps01.SteelInfor.SL1 = "1"
                                ' SLA is SL1 times the member count, so SL1 3 with SoLuongCK 2
                                ' gives 6.
                                ps01.SteelInfor.SLA = CStr(Mat_Bang_Dam.Maths.CInt(ps01.SteelInfor.SL1, 1) * SoLuongCK)

                                ' In continuous mode FindMatchSteel runs first and LaySHLienTuc
                                ' derives SH afterwards; otherwise SH00 is set first and
                                ' FindMatchSteel runs after it.
                                If CutSteelLienTucMdl.LienTucMode Then
                                    Call FindMatchSteel(ps01.SteelInfor, lr1)
                                    ps01.SteelInfor.SH = LaySHLienTuc(ps01.SteelInfor, lr1, SH00)
                                Else
                                    ps01.SteelInfor.SH = SH00
                                    Call FindMatchSteel(ps01.SteelInfor, lr1)
                                End If
                                ' SaveTo runs before DAI is updated below, so the data saved on
                                ' the piece keeps the earlier DAI.
                                ps01.SteelInfor.SaveTo(lr1)
                                Dim objs = TaoGhiChu_Shop_Dam(ps01.SteelInfor, lr1, tr, btr, Nothing, True)
                                ' The size label is the first DBText containing %%c, AutoCAD's
                                ' diameter sign code. It is rewritten with the piece length, which
                                ' Math.Round turns from 5234.6 into 5235. If no such text exists,
                                ' the note stays as TaoGhiChu_Shop_Dam made it.
                                Dim kich_thuoc As DBText = CType(objs.FirstOrDefault(Function(x) TypeOf x Is DBText And Tao_Thep.Ents.Textstring(x, Nothing).Contains("%%c")), DBText)
                                ps01.SteelInfor.DAI = CStr(Math.Round(lr1.Length))
                                If kich_thuoc.IsNN Then kich_thuoc.TextString = $"{ps01.SteelInfor.SL1}%%c{ps01.SteelInfor.DK}a{ps01.SteelInfor.A}" &
                                                                    "-L=" & SteelInfor.Round(Mat_Bang_Dam.Maths.CDouble(ps01.SteelInfor.DAI, 0), 10).ToString("0")
                            End If

                            If objects.IndexOf(lr1) < objects.Count - 1 Then
                                Dim pi1 As Point3d = If(lr1.StartPoint.X > lr1.EndPoint.X,
                                                    lr1.StartPoint, lr1.EndPoint)
                                If CutSteelJig.OverLapSteel <= 0.001 Then
                                    VeMoiNoiCoupler(pi1, If(Rebars.Any, Rebars.FirstOrDefault.DK, 20), tr, btr)
                                Else
                                    Dim rd As New RotatedDimension(0, pi1.Move(-If(Rebars.Any, Rebars.FirstOrDefault.DK, 50) * CutSteelJig.OverLapSteel, 0, 0), pi1,
                                                                   pi1.Move(0, 100, 0), "", Tbls.Search(_db, dimStyleName, Tbls.TBType.DimStyle))
                                    HieuChinhDimThep(rd, tr, btr)
                                End If
                            End If

                            If IsNN(dam) AndAlso (k = 0 OrElse k >= objects.Count - 1) Then
                                Call DimThanhThep(lr1, dam, tr, btr)
                            End If
                            k += 1
                            ' Outside continuous mode each piece takes the next SH through
                            ' Maths.Increase.
                            If Not CutSteelLienTucMdl.LienTucMode Then SH00 = Maths.Increase(SH00, 1)
                        Next
                        ' From each group, the piece whose midpoint X is nearest the first bar's
                        ' midpoint X is collected for VeKRTThanhThep.
                        xKRTs.Add(objects.OrderBy(Function(x) Maths.Abs(x.MidPoint.X - pls(0).MidPoint.X)).FirstOrDefault)
                    Next
                    If stex.IsNN AndAlso xKRTs.Count > 0 Then
                        VeKRTThanhThep(xKRTs, stex, tr, btr)
                    End If
                Next
            End If
            If Not isUp Then
                Dim el = If(Not isUp, polylines, New List(Of Polyline))
                For Each it As Polyline In el
                    If it.StartPoint.X > it.EndPoint.X Then it.ReverseCurve()
                Next
                Dim plss2 As List(Of List(Of Polyline)) = GomthepSan(el, steels)
                For Each pls As List(Of Polyline) In plss2
                    For Each junk As Curve In curvethep
                        If junk.IsErased Then Continue For


                        If pls.Any(Function(ff) MinDist(junk.MidPoint, ff, False) < 1.0) AndAlso
                            Not junk.ObjectId.IsNull Then
                            junk.Erase(True)
                            XoaGhiChu(junk.ObjectId, tr, btr, ss)
                        End If
                    Next
                    Dim Rebars As New List(Of SteelItem)
                    For Each pl As Polyline In pls
                        Dim st = steels.FirstOrDefault(Function(z) z.SteelInfor.Curve = pl)
                        If st Is Nothing Then st = New PointProfile With
                                    {.SteelInfor = New SteelInfor With
                                    {.SL1 = "1", .SH = "???", .DK = "1"}}
                        Rebars.Add(st.SteelInfor.ToSteelItem)

                    Next
                    Dim Lans As List(Of Mienchiuluc) = If(IsNN(dam), dam.CacMienlucDuoi,
                                                                     New List(Of Mienchiuluc)
                                                                    )
                    Dim objectss = If(CutSteelLienTucMdl.LienTucMode, CutSteelLienTucMdl.CatThanhThepLienTuc(pls, Rebars,
                                                        CInt(CutSteelJig.OverLapSteel), sts),
                                                        CatThanhthep.CatthanhthepDuoi(pls, Lans, Rebars,
                                                        CInt(CutSteelJig.OverLapSteel), sts))

                    Dim ps01 As PointProfile = steels.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(0))

                    Dim stex As SteelRegion = If(st01, sts0.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(0)))
                    Dim xKRTs As New List(Of Curve)
                    Dim SH00 = ps01.SteelInfor.SH
                    For Each objects As List(Of Polyline) In objectss
                        Dim index As Integer = objectss.IndexOf(objects)
                        If index > 0 AndAlso index < pls.Count Then
                            Dim ps02 = steels.FirstOrDefault(Function(x) x.SteelInfor.Curve = pls(index))
                            If ps02.IsNN Then
                                ps01 = ps02
                                SH00 = ps02.SteelInfor.SH
                            End If
                        End If
                        Dim k As Integer = 0
                        ' Bottom pieces are visited in order of midpoint X, while the joint test
                        ' below uses each piece's position in objects.
                        For Each lr1 As Polyline In objects.OrderBy(Function(x) x.MidPoint.X)
                            SetLayer(lr1, "LA.TC")
                            If lr1.StartPoint.X > lr1.EndPoint.X Then lr1.ReverseCurve()
                            lr1.ToDatabase(tr, btr)

                            If ps01.IsNN Then
                                ps01.SteelInfor.CauKien = TenCK
                                If String.IsNullOrEmpty(ps01.SteelInfor.SL1) Then ps01.SteelInfor.SL1 = "1"
                                ps01.SteelInfor.SLA = CStr(Mat_Bang_Dam.Maths.CInt(ps01.SteelInfor.SL1, 1) * SoLuongCK)

                                If CutSteelLienTucMdl.LienTucMode Then
                                    Call FindMatchSteel(ps01.SteelInfor, lr1)
                                    ps01.SteelInfor.SH = LaySHLienTuc(ps01.SteelInfor, lr1, SH00)
                                Else
                                    ps01.SteelInfor.SH = SH00
                                    Call FindMatchSteel(ps01.SteelInfor, lr1)
                                End If
                                ps01.SteelInfor.SaveTo(lr1)
                                Dim objs = TaoGhiChu_Shop_Dam(ps01.SteelInfor, lr1, tr, btr, Nothing, True)
                                Dim kich_thuoc As DBText = CType(objs.FirstOrDefault(Function(x) TypeOf x Is DBText And Tao_Thep.Ents.Textstring(x, Nothing).Contains("%%c")), DBText)
                                ps01.SteelInfor.DAI = CStr(Math.Round(lr1.Length))
                                If kich_thuoc.IsNN Then kich_thuoc.TextString = $"{ps01.SteelInfor.SL1}%%c{ps01.SteelInfor.DK}a{ps01.SteelInfor.A}" &
                                                                    "-L=" & SteelInfor.Round(Mat_Bang_Dam.Maths.CDouble(ps01.SteelInfor.DAI, 0), 10).ToString("0")
                            End If

                            If objects.IndexOf(lr1) < objects.Count - 1 Then
                                Dim pi1 As Point3d = If(lr1.StartPoint.X > lr1.EndPoint.X,
                                                lr1.StartPoint, lr1.EndPoint)
                                If CutSteelJig.OverLapSteel <= 0.001 Then
                                    VeMoiNoiCoupler(pi1, If(Rebars.Any, Rebars.FirstOrDefault.DK, 20), tr, btr)
                                Else
                                    Dim rd As New RotatedDimension(0, pi1.Move(-If(Rebars.Any, Rebars.FirstOrDefault.DK, 50) * CutSteelJig.OverLapSteel, 0, 0), pi1,
                                                               pi1.Move(0, 100, 0), "", Tbls.Search(_db, dimStyleName, Tbls.TBType.DimStyle))
                                    HieuChinhDimThep(rd, tr, btr)
                                End If

                            End If

                            If IsNN(dam) AndAlso (k = 0 OrElse k >= objects.Count - 1) Then
                                Call DimThanhThep(lr1, dam, tr, btr)
                            End If
                            k += 1
                            If Not CutSteelLienTucMdl.LienTucMode Then SH00 = Maths.Increase(SH00, 1)
                        Next
                        xKRTs.Add(objects.OrderBy(Function(x) Maths.Abs(x.MidPoint.X - pls(0).MidPoint.X)).FirstOrDefault)
                    Next
                    If stex.IsNN AndAlso xKRTs.Count > 0 Then
                        VeKRTThanhThep(xKRTs, stex, tr, btr)
                    End If
                Next
            End If

            ' When EntLast was null no entity is turned back, and pieces stay in the rotated
            ' frame.
            If Not id01.IsNull Then
                For Each bt As ObjectId In btr
                    If bt.Handle.Value <= id01.Handle.Value Then Continue For
                    Dim ent = TryCast(tr.GetObject(bt, OpenMode.ForWrite, False, True), Entity)
                    If ent.IsNN Then ent.TransformBy(st01.Matrix3d.Inverse)
                Next
            End If
            tr.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Returns the ids in btr whose handle is greater than entlast's, so entlast 2A0 gives 2A1
    ''' onward; a null entlast gives an empty list.
    ''' </summary>
    Public Function SSNewer(entlast As ObjectId, btr As BlockTableRecord) As List(Of ObjectId)
        Dim ss = New List(Of ObjectId)
        If Not entlast.IsNull Then
            For Each bt As ObjectId In btr
                If bt.Handle.Value <= entlast.Handle.Value Then Continue For
                ss.Add(bt)
            Next

        End If
        Return ss
    End Function

    ''' <summary>
    ''' Places sxCAD.KRT blocks where the collected pieces cross a vertical boundary line of the
    ''' region. Nothing is drawn without a boundary, with fewer than two crossing lines at the probe
    ''' point, without a line parallel to Y within 0.01, or without the block definition.
    ''' </summary>
    Public Sub VeKRTThanhThep(segCurve As List(Of Curve), sts0 As SteelRegion, tr As Transaction, btr As BlockTableRecord)
        If Not (sts0 IsNot Nothing AndAlso sts0.Boundary IsNot Nothing) OrElse segCurve.Count < 1 Then Exit Sub
        ' The probe point comes from mdl_ve.Polar on the first piece's midpoint and its bounds'
        ' TopLeft, with the distance capped at 1000: 500 for a 2000-long piece and 1000 for a
        ' 6000-long one.
        Dim pi01 = mdl_ve.Polar(segCurve(0).MidPoint, segCurve(0).Bounds.Value.TopLeft, Math.Min(0.25 * segCurve(0).Length, 1000))
        Dim lss = sts0.Boundary.GetCrossingLines(pi01)
        If lss.Count < 2 Then Exit Sub
        Dim cl = lss.FirstOrDefault(Function(x) x.GetAsVector.IsParallelTo(Vector3d.YAxis, New Tolerance(0.01, 0.01)))
        If cl.IsNN Then
            Dim idBlk = Mat_Bang_Dam.Tbls.Search(btr.Database, "sxCAD.KRT", Mat_Bang_Dam.Tbls.TBType.Block)

            If Not idBlk.IsNull Then
                For Each seg In segCurve
                    Dim pis = TimGiaoCat.IntersectWith(cl, seg, Intersect.OnBothOperands)
                    If pis.Count = 0 Then Continue For

                    ' One block is placed per piece crossing the line, each at the line's start,
                    ' turned along it and scaled by 100. L is set to the line length and D1 to the
                    ' distance to the first crossing, and both properties are set only after
                    ' ToDatabase.
                    Dim tree As New BlockReference(cl.StartPoint, idBlk)
                    tree.Rotation = GetAngleTo(cl.StartPoint, cl.EndPoint)
                    tree.ScaleFactors = New Scale3d(100)
                    tree.ToDatabase(tr, btr)
                    tree.SetPros("L", cl.Length)
                    tree.SetPros("D1", cl.StartPoint.Dist2d(pis(0)))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text height is at least 1 and is divided by the dimension's Dimscale when that exceeds
    ''' 0.001, so height 2.5 with Dimscale 100 gives 0.025.
    ''' </summary>
    Public Sub HieuChinhDimThep(rd As RotatedDimension, tr As Transaction, btr As BlockTableRecord)
        Dim cao_chu = Math.Max(1, cao_chu_ghi_chu_thep)
        If cao_chu > 0.001 Then
            rd.Dimtxt = cao_chu
            If rd.Dimscale > 0.001 Then
                cao_chu /= rd.Dimscale
                rd.Dimtxt = cao_chu
            End If
        End If
        SetLayer(rd, "LA.DIM")
        rd.ToDatabase(tr, btr)
    End Sub

    ''' <summary>
    ''' Re-fits anchorage only when the shop form is open and cb_tinh_lai_neo is not False. A
    ''' Nothing check state makes the comparison Nothing, which If treats as False, so the analysis
    ''' still runs.
    ''' </summary>
    Public Sub HieuChinhSteel(sts1 As List(Of SteelSegment), dam As DamBT)
        If Not IsNN(MyCommands._ShopThepSanWPF) OrElse MyCommands._ShopThepSanWPF.cb_tinh_lai_neo.IsChecked = False Then Exit Sub
        ' Both anchor values are floored at 1; 40, 30 and 25 are the fallback arguments passed to
        ' CDouble, and NorlazoVeThep has no floor.
        Dim KhoangNeoTren As Double = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.KhoangNeoTren.Text, 40))
        Dim KhoangNeoduoi As Double = Math.Max(1, Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.KhoangNeoduoi.Text, 30))
        Dim NorlazoVeThep As Double = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.NorlazoVeThep.Text, 25)
        AnalyzerLayers.HieuChinhSteel(sts1, dam, KhoangNeoTren, KhoangNeoduoi, NorlazoVeThep, False)
    End Sub

    ''' <summary>
    ''' Adds horizontal dimensions from the last vertex on each side of the centre to the edge of
    ''' the support there, or else to the Xvalue of a matching non-column support in Danhsachnhip.
    ''' dam must not be Nothing; the callers in this module check it first.
    ''' </summary>
    Public Sub DimThanhThep(segCurve As Curve, dam As DamBT, tr As Transaction, btr As BlockTableRecord)

        Dim norlazoVeThep As Double = If(IsNN(MyCommands._ShopThepSanWPF), Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.NorlazoVeThep.Text, 25), 25)
        Dim db = Curs.Database
        Dim cao_chu = cao_chu_ghi_chu_thep()
        Khoi_Tao_Dim_Style_Htext(cao_chu)
        Dim dimStyleName = SYS_DIMSTYLE_SXC & cao_chu
        Dim dimId = Tbls.Search(db, dimStyleName, Tbls.TBType.DimStyle)
        Try
            ' Vertices are de-duplicated with tolerance 1 and straight runs removed with 0.01. The
            ' collection is then reversed if needed so the first vertex is not right of the last.
            Dim targetPoint3dCollection1 As Point3dCollection = segCurve.Coordinates.RemoveDuplicate(1).RemoveStraight(0.01)
            If targetPoint3dCollection1(0).X > targetPoint3dCollection1.Last.X Then targetPoint3dCollection1 = Point3dExtensions.Reverse(targetPoint3dCollection1)
            Dim leftPts As List(Of Point3d) = targetPoint3dCollection1.OfType(Of Point3d).
                                                             Where(Function(x) x.X < segCurve.MiddleCenter.X).ToList
            If leftPts.Count > 0 Then

                ' The left support is the first Gois entry whose X extent contains the piece's
                ' minimum X; the right one below is the last entry containing its maximum X.
                Dim goiTrai = dam.Gois.FirstOrDefault(Function(x) Mat_Bang_Dam.Maths.Inside(segCurve.Bounds.Value.MinPoint.X, x.Extents.MinPoint.X, x.Extents.MaxPoint.X))
                If goiTrai.IsNN Then
                    Dim rd1 = New RotatedDimension(0, leftPts.Last, leftPts.Last.MatchX(goiTrai.Extents.MaxPoint.X, 0), leftPts.Last.Move(0, 100, 0),
                       "", dimId)
                    HieuChinhDimThep(rd1, tr, btr)
                ElseIf dam.Danhsachnhip.Count > 0 Then

                    ' Fallback match: a span whose left support is not a column and whose Xvalue
                    ' lies within 3 × norlazoVeThep of the first vertex X, which is 75 with the
                    ' default 25.
                    Dim nhip = dam.Danhsachnhip.FirstOrDefault(Function(x) IsNN(x.Goitrai) AndAlso
                            Not x.Goitrai.IsCot AndAlso Maths.Eq(x.Goitrai.Xvalue, targetPoint3dCollection1(0).X, 3 * norlazoVeThep))
                    If nhip.IsNN Then
                        Dim rd1 = New RotatedDimension(0, leftPts.Last, leftPts.Last.MatchX(nhip.Goitrai.Xvalue, 0), leftPts.Last.Move(0, 100, 0),
                           "", dimId)
                        HieuChinhDimThep(rd1, tr, btr)
                    End If
                End If

            End If

            Dim rightPts As List(Of Point3d) = targetPoint3dCollection1.OfType(Of Point3d).
                                                             Where(Function(x) x.X > segCurve.MiddleCenter.X).ToList
            If rightPts.Count > 0 Then

                Dim goiPhai = dam.Gois.LastOrDefault(Function(x) Mat_Bang_Dam.Maths.Inside(segCurve.Bounds.Value.MaxPoint.X, x.Extents.MinPoint.X, x.Extents.MaxPoint.X))
                If goiPhai.IsNN Then

                    Dim rd1 = New RotatedDimension(0, rightPts.First, rightPts.First.MatchX(goiPhai.Extents.MinPoint.X, 0),
                       rightPts.First.Move(0, 100, 0), "", dimId)
                    HieuChinhDimThep(rd1, tr, btr)
                ElseIf dam.Danhsachnhip.Count > 0 Then
                    Dim nhip = dam.Danhsachnhip.FirstOrDefault(Function(x) IsNN(x.Goiphai) AndAlso
                              Not x.Goiphai.IsCot AndAlso Maths.Eq(x.Goiphai.Xvalue, targetPoint3dCollection1(targetPoint3dCollection1.Count - 1).X, 3 * norlazoVeThep))
                    If nhip.IsNN Then
                        Dim rd1 = New RotatedDimension(0, rightPts.First, rightPts.First.MatchX(nhip.Goiphai.Xvalue, 0),
                       rightPts.First.Move(0, 100, 0), "", dimId)
                        HieuChinhDimThep(rd1, tr, btr)
                    End If

                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' AutoCAD runtime errors are written to the command line; other exception types
            ' propagate to the caller.
            EDs.WriteLine($"{ex}", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns one group per polyline. A bar with SL1 over 1 and longer than MaxSteel gets a copy
    ''' moved down by the smaller of -oldKC and -1.5 × height, so oldKC 500 and height 400 give
    ''' -600. Its count is split: SL1 5 leaves 3 on the original and 2 on the copy, and their SH
    ''' values get .1 and .2.
    ''' </summary>
    Public Function GomthepSan(polylines As List(Of Polyline), ByRef pps As List(Of PointProfile)) As List(Of List(Of Polyline))
        Dim oldKC As Integer = 500
        If IsNN(MyCommands._ShopThepSanWPF) Then oldKC = CInt(Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSanWPF.KhoangCach2Thep.Text, 0))
        Dim plss As New List(Of List(Of Polyline))
        For Each pl As Polyline In polylines
            Dim pls = New List(Of Polyline) From {pl}
            plss.Add(pls)

            Dim ps0 As PointProfile = pps.FirstOrDefault(Function(x) x.SteelInfor.Curve = pl)
            If ps0.IsNN Then
                If Mat_Bang_Dam.Maths.CInt(ps0.SteelInfor.SL1, 0) > 1 AndAlso pl.Length > CutSteelJig.MaxSteel Then

                    Dim po = CType(pl.Clone, Polyline)
                    po.TransformBy(Matrix3d.Displacement(New Vector3d(0, Math.Min(-oldKC, -1.5 * pl.Bounds.Value.Height), 0)))
                    ' The new profile is appended to pps, the caller's list, and ps0 is changed in
                    ' place, so the caller sees both changes.
                    Dim ps = CloneObjects.CloneObj(ps0)
                    ps.Position = po.MidPoint
                    ps.SteelInfor = ps0.SteelInfor.Clone
                    ps.SteelInfor.SL1 = Math.Floor(Mat_Bang_Dam.Maths.CInt(ps0.SteelInfor.SL1, 0) * 0.5).ToString("0")
                    ps0.SteelInfor.SL1 = (CDbl(ps0.SteelInfor.SL1) - Mat_Bang_Dam.Maths.CInt(ps.SteelInfor.SL1, 0)).ToString("0")
                    ps0.SteelInfor.SH += ".1"
                    ps.SteelInfor.SH += ".2"
                    ps.SteelInfor.Curve = po
                    pls.Add(po)
                    pps.Add(ps)
                End If
            End If
        Next

        Return plss
    End Function

    ''' <summary>
    ''' Builds one SteelRegion per recognised entity: block references whose RealName passes
    ''' StringExtensions.Any with thep-loai, and curves whose saved data has an SH. The transaction
    ''' is never committed, so no change made here is kept.
    ''' </summary>
    Public Function GetSteelRegions(ids As List(Of ObjectId)) As List(Of SteelRegion)
        Dim steelObjects As New List(Of SteelRegion)
        If ids.Count = 0 Then Return steelObjects
        Dim db As Database
        Using EDs.DOC.LockDocument
            db = EDs.DOC.Database
            Using tr = db.TransactionManager.StartTransaction
                Dim sf0 As New CauKienInfor

                For Each id As ObjectId In ids
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                    Dim bl1 As BlockReference = TryCast(ent, BlockReference)
                    If bl1.IsNN Then

                        Dim blockname = bl1.RealName
                        If StringExtensions.Any(blockname, "thep-loai") Then

                            Dim plan0 As Plan = Nothing
                            Dim centerLine1 As Line = Nothing
                            Dim centerLine2 As Line = Nothing
                            ' GetSteelRegion fills the two centre lines through its arguments.
                            ' When both come back, Max and Min take their lengths, and Distance is
                            ' measured from the first line's start to the second line.
                            Dim steelRegion01 = GetInfors.GetSteelRegion(plan0, bl1, centerLine1, centerLine2, sf0)
                            steelRegion01.SteelInfor.BlockReference = bl1
                            steelRegion01.ObjectId = id
                            steelObjects.Add(steelRegion01)
                            If centerLine1 IsNot Nothing AndAlso centerLine2 IsNot Nothing Then
                                steelRegion01.SteelInfor.Max = Math.Max(centerLine1.Length, centerLine2.Length)
                                steelRegion01.SteelInfor.Min = Math.Min(centerLine1.Length, centerLine2.Length)
                                steelRegion01.SteelInfor.Distance = MinDist(centerLine1.StartPoint, centerLine2, False)
                            End If
                        End If
                    Else
                        Dim cv = TryCast(ent, Curve)
                        If cv IsNot Nothing Then

                            Dim steelInforx = SteelInfor.ReadFrom(ent)
                            If Not String.IsNullOrEmpty(steelInforx.SH) Then
                                'Get Center line
                                Dim ents = Curves.Explode(cv).OfType(Of Curve)
                                Dim centerLine = ents.OrderBy(Function(x) -x.Length).FirstOrDefault
                                Dim region As New SteelRegion With
                                    {.SteelInfor = steelInforx, .Center = CType(centerLine, Line)}
                                steelInforx.Curve = CType(cv.Clone, Curve)
                                region.Center = CType(centerLine.Clone, Line)

                                region.ObjectId = id

                                steelObjects.Add(region)

                            End If
                        End If
                    End If

                Next

            End Using

        End Using

        Return steelObjects
    End Function

    ''' <summary>
    ''' Collects clones of circles on Goi.Layer with radius over 1 as support markers. A failed
    ''' selection gives an empty list, and the transaction is never committed.
    ''' </summary>
    Public Function GenerateBT(ed As Editor) As List(Of Curve)
        Dim cs = New List(Of Curve)
        Dim rs = ed.SelectAll(New SelectionFilter(New TypedValue() {New TypedValue(0, "Circle"),
                                    New TypedValue(8, Goi.Layer)}))
        If rs.Status = PromptStatus.OK Then

            Using tr As Transaction = Curs.Start(Nothing)
                Dim pis As New List(Of Point3d)
                For Each idBT In rs.Value.GetObjectIds

                    Dim ent As Circle = CType(tr.GetObject(idBT, OpenMode.ForRead), Circle)
                    If ent.IsNN AndAlso ent.Radius > 1 Then

                        cs.Add(CType(ent.Clone(), Curve))


                    End If
                Next
            End Using
        End If
        Return cs
    End Function

    ''' <summary>
    ''' Switches LA.DEF off in the layer table when it exists and reports the result on the command
    ''' line, under a document lock.
    ''' </summary>
    Public Sub TurnLayerOff()
        Using EDs.DOC.LockDocument
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            'Bắt đầu transaction
            Dim layerName As String = "LA.DEF"

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim lt = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                If lt.Has(layerName) Then
                    Dim ltr = CType(tr.GetObject(lt(layerName), OpenMode.ForWrite), LayerTableRecord)
                    ltr.IsOff = True
                    ed.WriteMessage(vbLf & "Layer " & layerName & " đã TẮT")
                Else
                    ed.WriteMessage(vbLf & "Không tìm thấy layer: " & layerName)
                End If

                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same lookup as TurnLayerOff, setting IsOff back to False.
    ''' </summary>
    Public Sub TurnLayerOn()
        Using EDs.DOC.LockDocument
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            'Bắt đầu transaction
            Dim layerName As String = "LA.DEF"

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim lt = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                If lt.Has(layerName) Then
                    Dim ltr = CType(tr.GetObject(lt(layerName), OpenMode.ForWrite), LayerTableRecord)
                    ltr.IsOff = False
                    ed.WriteMessage(vbLf & "Layer " & layerName & " đã BẬT")
                Else
                    ed.WriteMessage(vbLf & "Không tìm thấy layer: " & layerName)
                End If

                tr.Commit()
            End Using
        End Using
    End Sub

End Module
End Namespace
