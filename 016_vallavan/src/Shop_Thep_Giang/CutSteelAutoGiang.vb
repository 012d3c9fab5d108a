' Cuts over-length longitudinal bars in a tie-beam shop drawing into stock-length pieces and
' redraws them. The user selects lines, lightweight polylines and arcs on the configured layers,
' and the command sorts them into three sets: closed axis-layer rectangles, beam outline curves
' and xdata-tagged bar profiles. The beam geometry comes from grouping the outline curves by
' distance or, failing that, from the nearest load region converted by ConvertToGiangBT. Bars
' within stock length are only dimensioned; longer ones are split into top and bottom sets,
' grouped, and cut against load regions or against regions derived from the rectangles. Each piece
' is written back with a mark, a note, a lap dimension or coupler at joints, and end dimensions.
' All edits run in one transaction, and the shared CutSteelJig settings MaxSteel, MaxGoi and
' OverLapSteel are read, with MaxSteel also rewritten in place.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Windows
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports vallavan.Mat_Bang_Dam
Imports vallavan.PR_Tool
Imports vallavan.Shop_Thep_Dam
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic.VbLanguageExts

Namespace Shop_Thep_Giang
Public Module CutSteelAutoGiang


    ''' <summary>
    ''' Entry point of the command. It needs the Shop Giang WPF window to be open, because every
    ''' layer name it uses is read from that window.
    ''' </summary>
    Public Sub CutPolyline_auto_Giang()

        Khoi_Tao_sxcad()
        Dim cao_chu As Double = cao_chu_ghi_chu_thep()
        Khoi_Tao_Dim_Style_Htext(cao_chu)
        ' The dimension style name is the prefix with the text height appended, so a height of 2.5
        ' gives SYS_DIMSTYLE_SXC followed by "2.5". The same name is looked up later when lap
        ' dimensions are built.
        Dim sDimStyle As String = SYS_DIMSTYLE_SXC & cao_chu

        ' MaxSteel below 1 falls back to 11.7. Values up to 12 are taken as metres and scaled, so
        ' 11.7 becomes 11700 drawing units.
        If CutSteelJig.MaxSteel < 1 Then CutSteelJig.MaxSteel = 11.7
        ' MaxSteel is stored back into the shared setting, so later runs already see the scaled
        ' value and skip this step.
        If CutSteelJig.MaxSteel <= 12 Then CutSteelJig.MaxSteel = CutSteelJig.MaxSteel * 1000

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        Dim ShopGiang = Shop_Thep_Dam.MyCommands._ShopGiangWPF
        If ShopGiang Is Nothing Then Exit Sub

        ' The mode comes from the Any extension applied to the LayerProfile text with "Auto". In
        ' auto mode the bar layers are the first entries of every LayerProfiles value; otherwise
        ' they are parsed from the LayerBT text.
        Dim isAuto As Boolean = ShopGiang.LayerProfile.Text.Any("Auto")
        Dim notAuto As Boolean = Not isAuto
        Tbls.InitContents()
        Tbls.AddLayer(db, LA_DEF(), False, 8, "CONTINUOUS", False)
        Dim layers_auto = If(notAuto,
           Mat_Bang_Dam.ListExtensions.ConvertToList(Of String)(ShopGiang.LayerBT.Text),
           Shop_Thep_Dam.Defs.LayerProfiles.Values.Select(Function(x) x(0)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList
            )
        ' Profile layers are the second entry of each LayerProfiles value, with empty names
        ' dropped. Only curves on these layers can become bar profiles below.
        Dim layers_auto_Profile = Shop_Thep_Dam.Defs.LayerProfiles.Values.Select(Function(x) x(1)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList

        Dim pfr As PromptSelectionResult
        ' The filter uses DXF code 0 for entity types and code 8 for a comma-separated list of
        ' layer names. It covers the axis, beam, steel, text and note layers from the window and
        ' from Defs.
        pfr = ed.GetSelection(New SelectionFilter(New TypedValue() {
                                                                New TypedValue(0, "LINE,LWPOLYLINE,ARC"),
                                                                New TypedValue(8, String.Join(",", {LA_TRUC(),
                                                                                                        ShopGiang.LayerBT.Text,
                                                                                                        ShopGiang.LayerSteel.Text,
                                                                                                        ShopGiang.LayerText.Text,
                                                                                                        ShopGiang.LayerGhiChu.Text}) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerBT()) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerST()) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerTxts()) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerBT()) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerGC()) & "," &
                                                                                            String.Join(",", Shop_Thep_Dam.Defs.LayerSH()))
                                                                              }))
        ' Any cancelled or empty selection ends the command before a transaction is opened.
        If pfr.Status <> PromptStatus.OK Then Exit Sub

        'cai dat cho phu hop voi shop Thep Auto
        Dim ListIds As List(Of ObjectId) = EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE")

        Using Tx = Curs.Start(Nothing)
            Dim btr = CType(Tx.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            Dim dbs As New List(Of Entity)
            Dim mdb As New List(Of Polyline)
            For Each oid As ObjectId In pfr.Value.GetObjectIds
                ' Objects are opened for write and with erased objects allowed. Anything without
                ' bounds is skipped, so it never reaches the curve lists.
                Dim db1 = CType(Tx.GetObject(oid, OpenMode.ForWrite, False, True), Entity)
                If db1 Is Nothing OrElse db1.Bounds.HasValue = False Then
                    Continue For
                End If
                Dim mls = TryCast(db1, Polyline)
                ' Only closed-area polylines on the axis layer go to mdb; they mark the zones used
                ' to build cutting regions. Every other selected entity joins dbs.
                If mls.IsNN AndAlso (mls.Layer).Eq(LA_TRUC()) AndAlso mls.Area > 1 Then
                    mdb.Add(mls)
                Else
                    dbs.Add(db1)
                End If
            Next

            ' The left-to-right order by centre X matters. The gap loops further down compare each
            ' rectangle only with the next one in the list.
            mdb = mdb.OrderBy(Function(x) x.MiddleCenter.X).ToList
            Dim curveMains = DBObjectCollections.ToList(Of Curve)(dbs, Nothing)
            Dim lines As List(Of Curve) = curveMains.Where(Function(cv) layers_auto.Any(Function(x) x.Eq(cv.Layer))).ToList

            ' A bar counts as labelled only if it is on a profile layer and carries MIVELIA.VHH.TTH
            ' xdata.
            Dim BTs As List(Of Curve) = curveMains.Where(Function(cv) layers_auto_Profile.Any(Function(x) x.Eq(cv.Layer) AndAlso cv.GetXDataForApplication("MIVELIA.VHH.TTH").IsNN)).ToList

            Dim mbt = BTs.FirstOrDefault
            ' With no tagged bar the method returns before Commit is reached. mbt is also the
            ' property source copied onto every new piece.
            If mbt Is Nothing Then Exit Sub

            Dim listItemBT As New List(Of SteelSegment)
            Dim PointProfiles As New List(Of PointProfile)
            For Each bt In BTs
                Dim si As SteelInfor = SteelInfor.ReadFrom(bt)
                If String.IsNullOrEmpty(si.DK) Then
                    Continue For
                End If
                ' The match tolerance is half the bar diameter. For DK 20 a polyline counts as
                ' this profile's bar when it passes within 10 units of the bar midpoint.
                PointProfiles.Add(New PointProfile With {.Position = bt.MidPoint, .SteelInfor = si, .Tolerance = 0.5 * si.DK.ToDouble(0)})
                ' Bars at least 10 units shorter than MaxSteel (for 11700, shorter than 11690) are
                ' already stock length. They are passed to the cutting routines as existing items
                ' rather than being cut.
                If bt.Length < CutSteelJig.MaxSteel - 10 Then
                    listItemBT.Add(New SteelSegment With {.SteelItem = si.ToSteelItem, .Curve = bt, .ObjectId = bt.ObjectId})
                End If
            Next

            Dim length_max As Double = CutSteelJig.MaxGoi * 0.5
            Dim giangbt As GiangBT = Nothing
            ' Outline curves closer than half of MaxGoi are grouped together. Only the first group
            ' becomes the beam.
            Dim groupbts As List(Of List(Of Curve)) = GroupObjects.GroupByDist(Of Curve)(lines, length_max)
            If groupbts.Count > 0 Then
                giangbt = GiangBT.CreateGiang(groupbts(0), length_max, Nothing)
            Else
                'Nếu ko phai Group thi Auto hoac Giang BTD, den dam BTH 
                Dim ListMcls = GetMienChiuLucs(ed, Nothing)
                If ListMcls.Count = 0 Then Exit Sub
                Dim damBT = If(ListMcls.IsNN AndAlso ListMcls.Count > 0, ListMcls.OrderBy(Function(x) mbt.MiddleCenter.Dist2d(x.Extents.MiddleCenter)).FirstOrDefault, Nothing)
                If damBT IsNot Nothing Then giangbt = ConvertToGiangBT(damBT)
            End If

            If giangbt IsNot Nothing AndAlso giangbt.Danhsachnhip IsNot Nothing AndAlso giangbt.Danhsachnhip.Count > 0 Then

                Dim ListLWP = BTs.ExplodeToPolylines()
                ' Exploded bar polylines are rejoined by JoinAll with 3, so collinear parts of one
                ' bar are treated as one length before being compared with MaxSteel.
                Dim ListLWP1 = ListLWP.JoinAll(3)

                ' Bars longer than MaxSteel plus 0.1 are the ones to cut; the remaining ones are
                ' only dimensioned in the loop below.
                Dim listLWPBig = ListLWP1.Where(Function(x) x.Length > CutSteelJig.MaxSteel + 0.1).ToList
                '<END> Cat thep o phia tren: Cac thanh thep co chieu dai > do dai max

                For Each lwp In ListLWP1.Except(listLWPBig)
                    CatThepSanMdl.DimThanhThep(lwp, giangbt, Tx, btr)
                Next

                If listLWPBig.Count > 0 Then
                    Dim listLWPTren = CatThanhthep.TachthepTren(listLWPBig, giangbt).ToList
                    For Each lwp As Polyline In listLWPTren
                        ' Reversing where needed makes every top bar run left to right, so later
                        ' start, end and X-ordered logic sees a consistent direction.
                        If lwp.StartPoint.X > lwp.EndPoint.X Then lwp.ReverseCurve()
                    Next
                    Dim mlwpsTren = CatThanhthep.GomthepGiongnhau(listLWPTren)
                    For Each mlwp In mlwpsTren
                        For Each bt In BTs
                            ' The erased check stops a bar from being erased twice, and its notes
                            ' from being deleted twice, when it lies near polylines of more than
                            ' one group.
                            If bt.IsErased Then Continue For
                            If mlwp.Any(Function(x) bt.MidPoint.MinDist(x, False) < 1) Then
                                bt.Erase(True)
                                SteelItemExts.XoaGhiChu(bt.ObjectId, Tx, btr, ListIds)
                            End If
                        Next

                        Dim listitems As New List(Of SteelItem)
                        For Each bt In mlwp
                            ' One SteelItem is added per polyline, in group order, so listitems
                            ' lines up with mlwp by index. Unmatched polylines get a placeholder
                            ' with SL1 "1", SH "???" and DK "1".
                            Dim pfs As PointProfile = PointProfiles.FirstOrDefault(Function(pp) pp.Position.MinDist(bt, False) < pp.Tolerance)
                            If pfs Is Nothing Then pfs = New PointProfile With {.SteelInfor = New Mat_Bang_Dam.SteelInfor With {.SL1 = "1", .SH = "???", .DK = "1"}}
                            listitems.Add(pfs.SteelInfor.ToSteelItem)
                        Next

                        Dim Mienluc_Tren = giangbt.CacMienlucTren
                        ' Rectangles whose centre lies above the beam centre govern the top bars.
                        Dim ListMotaLines = mdb.Where(Function(x) x.MiddleCenter.Y > giangbt.Extents.MiddleCenter.Y).ToList

                        ' A missing settings window, a missing checkbox or an unset IsChecked all
                        ' fall back to False.
                        Dim is_hatch_mcl As Boolean = If(Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF?.HatchVungCatThep?.IsChecked, False)

                        If ListMotaLines.Count > 0 Then
                            If is_hatch_mcl Then
                                ' With hatching on, each rectangle's X span becomes one negative
                                ' region and replaces the beam's own top regions.
                                Dim Mienlucs = ListMotaLines.Select(Function(x) New Mienchiuluc With {.Start = x.Bounds.Value.MinPoint.X, .End = x.Bounds.Value.MaxPoint.X, .IsMienAm = True}).ToList
                                Mienluc_Tren = Mienlucs.OrderBy(Function(x) x.Start).ToList
                            Else
                                Dim MienlucBoQua = Shop_Thep_Dam.MyCommands.GetExtents(ListMotaLines)
                                Dim BoQuas As New List(Of Mienchiuluc)
                                ' Otherwise the regions are the gaps not covered by rectangles.
                                ' For a beam spanning X 0 to 10000 with rectangles at 0–3000 and
                                ' 5000–8000, the gaps are 3000–5000 and 8000–10000; no left gap is
                                ' added because 0 is not below 0 − 10.
                                If giangbt.Extents.MinPoint.X < MienlucBoQua.MinPoint.X - 10 Then BoQuas.Add(New Mienchiuluc With {.Start = giangbt.Extents.MinPoint.X, .End = MienlucBoQua.MinPoint.X})
                                If giangbt.Extents.MaxPoint.X > MienlucBoQua.MaxPoint.X + 10 Then BoQuas.Add(New Mienchiuluc With {.Start = MienlucBoQua.MaxPoint.X, .End = giangbt.Extents.MaxPoint.X})
                                If ListMotaLines.Count > 1 Then
                                    For i = 0 To ListMotaLines.Count - 2
                                        ' A gap between neighbouring rectangles counts only when
                                        ' it is wider than 10 units.
                                        If ListMotaLines(i + 1).Bounds.Value.MinPoint.X > ListMotaLines(i).Bounds.Value.MaxPoint.X + 10 Then
                                            BoQuas.Add(New Mienchiuluc With {.Start = ListMotaLines(i).Bounds.Value.MaxPoint.X, .End = ListMotaLines(i + 1).Bounds.Value.MinPoint.X})
                                        End If
                                    Next
                                End If
                                BoQuas.ForEach(Sub(x) x.IsMienAm = True)
                                Mienluc_Tren = BoQuas.OrderBy(Function(x) x.Start).ToList
                            End If
                        End If

                        ' The cutting routine returns one list of pieces per polyline of the
                        ' group. Below, each list is paired with the polyline at the same index to
                        ' find its profile.
                        Dim lsts = CatThanhthep.CatthanhthepTren(mlwp, Mienluc_Tren, listitems, CutSteelJig.OverLapSteel, listItemBT)
                        Dim index As Integer = 0
                        For Each lst In lsts
                            index = 0
                            Dim pfs As PointProfile = PointProfiles.FirstOrDefault(Function(pp) pp.Position.MinDist(mlwp(lsts.IndexOf(lst)), False) < pp.Tolerance)
                            Dim sl1 = pfs?.SteelInfor.SH
                            ' The mark sequence starts one step after the profile's current SH.
                            ' Because SH is overwritten with each assigned mark, a later list that
                            ' matches the same profile continues the sequence instead of repeating
                            ' marks.
                            Dim sl1_inc As String = If(pfs.IsNN, sl1.IncrementAlphaNumericString, Nothing)
                            For Each pl In lst
                                ' Each piece copies the first bar's properties, moves to layer
                                ' LA.TC and is added to the current space before its steel data
                                ' and note are written.
                                pl.SetPropertiesFrom(mbt)
                                pl.SetLayer("LA.TC")
                                pl.ToDatabase(Tx, btr)
                                If pfs.IsNN Then
                                    pfs.SteelInfor.SH = sl1_inc
                                    FindMatchSteel(pfs.SteelInfor, pl)
                                    pfs.SteelInfor.SaveTo(pl)
                                    pfs.SteelInfor.TaoGhiChu_Shop_Dam(pl, Tx, btr, Nothing, True)
                                    pfs.SteelInfor.DAI = Math.Round(pl.Length)
                                End If

                                ' Only pieces before the last in the list get a joint, placed at
                                ' the piece's right-hand end.
                                If lst.IndexOf(pl) < lst.Count - 1 Then 'le Cuoi cung ko Ve Coupler
                                    Dim p As Point3d = If(pl.StartPoint.X > pl.EndPoint.X, pl.StartPoint, pl.EndPoint)
                                    If (CutSteelJig.OverLapSteel <= 0.001) Then
                                        VeMoiNoiCoupler(p, If(listitems.Any, listitems.FirstOrDefault.DK, 20), Tx, btr)
                                    Else
                                        Dim dim_Rotate As New RotatedDimension(0, p.Move(-If(listitems.Any, listitems.FirstOrDefault.DK, 50) * CutSteelJig.OverLapSteel, 0, 0),
                                                        p, p.Move(0, 100, 0), "", Tbls.Search(db, sDimStyle, Tbls.TBType.DimStyle))
                                        ' The text height is at least 1 and is divided by
                                        ' Dimscale, so a height of 2.5 with Dimscale 25 sets
                                        ' Dimtxt to 0.1. The bottom branch leaves the style's text
                                        ' height as it is.
                                        Dim sb As Object = Math.Max(1, cao_chu_ghi_chu_thep())
                                        If sb > 0.001 Then
                                            dim_Rotate.Dimtxt = sb
                                            If dim_Rotate.Dimscale > 0.001 Then
                                                sb /= dim_Rotate.Dimscale
                                                dim_Rotate.Dimtxt = sb
                                            End If
                                        End If

                                        dim_Rotate.SetLayer("LA.DIM")
                                        dim_Rotate.ToDatabase(Tx, btr)
                                    End If

                                End If

                                ' Only the first and last piece of each list get their own bar
                                ' dimensions. index restarts for every list.
                                If giangbt.IsNN AndAlso (index = 0 OrElse index >= lst.Count - 1) Then CatThepSanMdl.DimThanhThep(pl, giangbt, Tx, btr)
                                index += 1
                                If pfs.IsNN Then sl1_inc = sl1_inc.IncrementAlphaNumericString
                            Next
                        Next
                    Next

                    ' The bottom bars follow the same steps as the top bars, using rectangles
                    ' below the beam centre and the beam's bottom load regions.
                    Dim listLWPBT = CatThanhthep.TachthepDuoi(listLWPBig, giangbt).ToList
                    For Each lwp As Polyline In listLWPBT
                        If lwp.StartPoint.X > lwp.EndPoint.X Then lwp.ReverseCurve()
                    Next
                    Dim mlwps = CatThanhthep.GomthepGiongnhau(listLWPBT)
                    For Each mlwp In mlwps
                        For Each bt In BTs
                            If bt.IsErased Then Continue For
                            If mlwp.Any(Function(x) bt.MidPoint.MinDist(x, False) < 1) Then
                                bt.Erase(True)
                                SteelItemExts.XoaGhiChu(bt.ObjectId, Tx, btr, ListIds)
                            End If
                        Next

                        Dim listitems As New List(Of SteelItem)
                        For Each bt In mlwp
                            Dim pfs As PointProfile = PointProfiles.FirstOrDefault(Function(pp) pp.Position.MinDist(bt, False) < pp.Tolerance)
                            If pfs Is Nothing Then pfs = New PointProfile With {.SteelInfor = New Mat_Bang_Dam.SteelInfor With {.SL1 = "1", .SH = "???", .DK = "1"}}
                            listitems.Add(pfs.SteelInfor.ToSteelItem)
                        Next

                        Dim Mienluc_Duoi = giangbt.CacMienlucDuoi
                        Dim ListMotaLines = mdb.Where(Function(x) x.MiddleCenter.Y < giangbt.Extents.MiddleCenter.Y).ToList
                        Dim is_hatch_mcl As Boolean = If(Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF?.HatchVungCatThep?.IsChecked, False)
                        If ListMotaLines.Count > 0 Then
                            If is_hatch_mcl Then
                                Dim mlcshs = ListMotaLines.Select(Function(x) New Mienchiuluc With {.Start = x.Bounds.Value.MinPoint.X, .End = x.Bounds.Value.MaxPoint.X, .IsMienAm = True}).ToList
                                Mienluc_Duoi = mlcshs.OrderBy(Function(x) x.Start).ToList
                            Else
                                Dim MienlucBoQua = Shop_Thep_Dam.MyCommands.GetExtents(ListMotaLines)

                                Dim BoQuas As New List(Of Mienchiuluc)
                                If giangbt.Extents.MinPoint.X < MienlucBoQua.MinPoint.X - 10 Then BoQuas.Add(New Mienchiuluc With {.Start = giangbt.Extents.MinPoint.X, .End = MienlucBoQua.MinPoint.X})
                                If giangbt.Extents.MaxPoint.X > MienlucBoQua.MaxPoint.X + 10 Then BoQuas.Add(New Mienchiuluc With {.Start = MienlucBoQua.MaxPoint.X, .End = giangbt.Extents.MaxPoint.X})
                                'Lay Vung moi giua 2 mat bang, giua cac Vung co duoc hatch
                                If ListMotaLines.Count > 1 Then
                                    For i = 0 To ListMotaLines.Count - 2
                                        If ListMotaLines(i + 1).Bounds.Value.MinPoint.X > ListMotaLines(i).Bounds.Value.MaxPoint.X + 10 Then
                                            BoQuas.Add(New Mienchiuluc With {.Start = ListMotaLines(i).Bounds.Value.MaxPoint.X, .End = ListMotaLines(i + 1).Bounds.Value.MinPoint.X})
                                        End If
                                    Next
                                End If

                                BoQuas.ForEach(Sub(x) x.IsMienAm = True)
                                Mienluc_Duoi = BoQuas.OrderBy(Function(x) x.Start).ToList
                            End If
                        End If

                        Dim lsts = CatThanhthep.CatthanhthepDuoi(mlwp, Mienluc_Duoi, listitems, CutSteelJig.OverLapSteel, listItemBT)
                        Dim index As Integer = 0
                        For Each lst In lsts
                            index = 0
                            Dim pfs As PointProfile = PointProfiles.FirstOrDefault(Function(pp) pp.Position.MinDist(mlwp(lsts.IndexOf(lst)), False) < pp.Tolerance)
                            Dim sl1 = pfs?.SteelInfor.SH
                            Dim sl1_inc As String = If(pfs.IsNN, sl1.IncrementAlphaNumericString, Nothing)
                            ' Bottom pieces are processed in order of midpoint X, so marks and end
                            ' dimensions follow left to right. The joint test still uses each
                            ' piece's position in the returned list.
                            For Each pl In lst.OrderBy(Function(x) x.MidPoint.X)
                                pl.SetPropertiesFrom(mbt)
                                pl.SetLayer("LA.TC")
                                pl.ToDatabase(Tx, btr)
                                If pfs.IsNN Then
                                    pfs.SteelInfor.SH = sl1_inc
                                    FindMatchSteel(pfs.SteelInfor, pl)
                                    pfs.SteelInfor.SaveTo(pl)
                                    pfs.SteelInfor.TaoGhiChu_Shop_Dam(pl, Tx, btr, Nothing, True)
                                    pfs.SteelInfor.DAI = Math.Round(pl.Length)
                                End If

                                If lst.IndexOf(pl) < lst.Count - 1 Then 'le Cuoi cung ko Ve Coupler
                                    Dim p As Point3d = If(pl.StartPoint.X > pl.EndPoint.X, pl.StartPoint, pl.EndPoint)

                                    If (CutSteelJig.OverLapSteel <= 0.001) Then
                                        VeMoiNoiCoupler(p, If(listitems.Any, listitems.FirstOrDefault.DK, 20), Tx, btr)
                                    Else
                                        Dim dim_Rotate As New RotatedDimension(0, p.Move(-If(listitems.Any, listitems.FirstOrDefault.DK, 50) * CutSteelJig.OverLapSteel, 0, 0),
                                                p, p.Move(0, 100, 0), "", Tbls.Search(db, sDimStyle, Tbls.TBType.DimStyle))
                                        dim_Rotate.SetLayer("LA.DIM")
                                        dim_Rotate.ToDatabase(Tx, btr)
                                    End If
                                End If

                                If giangbt.IsNN AndAlso (index = 0 OrElse index >= lst.Count - 1) Then CatThepSanMdl.DimThanhThep(pl, giangbt, Tx, btr)

                                index += 1
                                If pfs.IsNN Then sl1_inc = sl1_inc.IncrementAlphaNumericString
                            Next
                        Next
                    Next
                Else
                    ' This message is shown when a beam was found but no bar exceeds MaxSteel. The
                    ' transaction is still committed, keeping the dimensions already added.
                    MsgBox("vallaVan: Không tìm thấy thép cần cắt (Các thanh thép có chiều dài > " & CutSteelJig.MaxSteel & ").", MsgBoxStyle.Information, Shop_Thep_Dam.Defs.Caption)
                End If

            Else
                MsgBox("vallaVan: Không tìm thấy giằng. Vui lòng kiểm tra cài đặt Layer phù hợp với bản vẽ!", MsgBoxStyle.Information, Shop_Thep_Dam.Defs.Caption)
            End If

            ' Commit is reached on both message paths as well as after cutting. Only the early
            ' Exit Sub returns inside the Using block skip it.
            Tx.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Returns Nothing for a missing load region or span list. Otherwise each span is wrapped in a
    ''' NhipGiang, and the support data Goi and Gois is carried over as it is.
    ''' </summary>
    Private Function ConvertToGiangBT(damBT As DamBT) As GiangBT
        If damBT Is Nothing OrElse damBT.Danhsachnhip Is Nothing Then Return Nothing

        Dim list As New List(Of NhipDam)
        For Each nip In damBT.Danhsachnhip
            list.Add(New NhipGiang(nip))
        Next
        Return New GiangBT With {
            .Danhsachnhip = list,
            .Goi = damBT.Goi,
            .Gois = damBT.Gois
        }
    End Function

End Module

End Namespace
