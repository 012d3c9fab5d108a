' Splits long beam reinforcement bars drawn as polylines into pieces no longer than
' CutSteelJig.MaxSteel and picks where each cut falls. Curves are gathered by layer and extents,
' exploded and joined into polylines, kept only if wholly above or below the beam, and grouped
' when length and end X match. The CatthanhthepTren and CatthanhthepDuoi loops ask Tinhdiemcat for
' each cut X. Tinhdiemcat tries the plain full-length cut first, then offcut reuse or module
' lengths through TinhdiemcatModule, then a shift inside the force regions. Every chosen X goes
' into a shared cacvitri set, so later bars keep their cuts apart from earlier ones.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Public Module CatThanhthep

    ''' <summary>
    ''' Opens every entity in the current space and keeps only curves whose Layer equals the given
    ''' name exactly and whose GeometricExtents pass IsNear against et; the returned curves were
    ''' opened read-only inside this transaction.
    ''' </summary>
    Public Function Nhomthep(et As Extents3d, layer As String) As List(Of Curve)
        Dim plines As New List(Of Curve)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        'Lấy bảng BlockTable
        Using trans As Transaction = db.TransactionManager.StartTransaction
            'Lấy bảng BlockTable ra
            Dim btr As BlockTableRecord = trans.GetObject(db.CurrentSpaceId, OpenMode.ForRead)
            Dim obj As ObjectId
            For Each obj In btr
                ' Checking the RX class on the ObjectId skips non-curve entities without opening
                ' them.
                If obj.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Curve))) = False Then Continue For
                '1.Khung
                Dim cr As Curve = trans.GetObject(obj, OpenMode.ForRead)
                If Not Object.Equals(cr.Layer, layer) Then Continue For
                If Not cr.GeometricExtents.IsNear(et) Then Continue For
                plines.Add(cr)
            Next
            trans.Commit()
        End Using
        Return plines
    End Function

    ''' <summary>
    ''' Turns the selected curves into polylines and joins those that connect, passing 3 to JoinAll,
    ''' so a bar drawn in several segments becomes one polyline before it is split.
    ''' </summary>
    Public Function Tachthep(ls As List(Of Curve)) As List(Of Polyline)
        '1. Explode
        Dim ldb As List(Of Polyline) = ls.ExplodeToPolylines()
        '2.Connect
        Dim Plines As List(Of Polyline) = ldb.JoinAll(3)
        Return Plines
    End Function

    ''' <summary>
    ''' Keeps bars whose lowest point is at or above the top of the beam extents, so a bar that
    ''' crosses the beam's top edge is dropped; each kept bar is then oriented with ReverseByPoint
    ''' against the beam's lower-left corner.
    ''' </summary>
    Public Function TachthepTren(ls As List(Of Polyline), dam As DamBT) As List(Of Polyline)
        Dim plnhoms As List(Of Polyline) = ls.Where(Function(pl) pl.GeometricExtents.MinPoint.Y >= dam.Extents.MaxPoint.Y).ToList
        ' Canh Start thanh thep gần phía dưới nhất char
        Dim hsPoint3d As Point3d = dam.Extents.MinPoint
        For Each pline As Polyline In plnhoms
            Call pline.ReverseByPoint(hsPoint3d, True)
        Next
        Return plnhoms
    End Function
    ''' <summary>
    ''' Mirror of TachthepTren for bars wholly at or below the bottom of the beam extents; the same
    ''' MinPoint reference is passed to ReverseByPoint.
    ''' </summary>
    Public Function TachthepDuoi(ls As List(Of Polyline), dam As DamBT) As List(Of Polyline)
        Dim plnhoms As List(Of Polyline) = ls.Where(Function(pl) pl.GeometricExtents.MaxPoint.Y <= dam.Extents.MinPoint.Y).ToList
        ' Canh Start thanh thep gần phía trên nhất char
        Dim hsPoint3d As Point3d = dam.Extents.MinPoint
        For Each pline As Polyline In plnhoms
            Call pline.ReverseByPoint(hsPoint3d, True)
        Next
        Return plnhoms
    End Function


    ''' <summary>
    ''' Groups bars that are copies of each other. A bar joins the group of the first unassigned bar
    ''' when its length, start X and end X are each within 0.1 of that bar; for example lengths 6000
    ''' and 6000.05 with start X 0 and 0.03 fall in one group.
    ''' </summary>
    Public Function GomthepGiongnhau(polylines As List(Of Polyline)) As List(Of List(Of Polyline))
        Dim groups As New List(Of List(Of Polyline))
        Dim allAdded As New HashSet(Of Polyline)

        For Each currentPl As Polyline In polylines
            ' A bar already placed in an earlier group is never the seed of a new one, so each bar
            ' lands in exactly one group.
            If allAdded.Contains(currentPl) Then Continue For

            Dim leng1 = currentPl.Length
            Dim xStart1 = CType(currentPl, Curve).StartPoint.X
            Dim xEnd1 = CType(currentPl, Curve).EndPoint.X
            ' Nhóm mới cho thanh thép hiện tại
            Dim currentGroup As New List(Of Polyline) From {currentPl}
            allAdded.Add(currentPl)

            ' Only bars not yet assigned are compared, and comparison is always against the seed
            ' bar, not against bars added later.
            Dim OtherPls = (From pl In polylines.Except(allAdded) Where Math.Abs(pl.Length - leng1) < 0.1 AndAlso
        Math.Abs(CType(pl, Curve).StartPoint.X - xStart1) < 0.1 AndAlso
        Math.Abs(CType(pl, Curve).EndPoint.X - xEnd1) < 0.1).ToList
            ' Thêm vào nhóm nếu khoảng cách nằm trong ngưỡng cho phép
            For Each pl2 In OtherPls
                currentGroup.Add(pl2)
                allAdded.Add(pl2)
            Next

            ' Nếu nhóm có ít nhất một thanh thì thêm vào nhóm
            If currentGroup.Count > 0 Then
                ' Ordering by the negated MiddleCenter.Y puts the highest bar of each group first.
                groups.Add((From pl In currentGroup Order By -pl.MiddleCenter.Y).ToList)
            End If
        Next

        Return groups
    End Function

    ''' <summary>
    ''' For each bar, cuts pieces off the start until the rest fits in MaxSteel; consecutive pieces
    ''' overlap by kcAnToan. Example: MaxSteel 11700, lap 600, bar 20000 and a cut at 11000 give
    ''' 0–11000 and 10400–20000, and the 9600 rest ends the loop. dias must line up with cungdang by
    ''' index.
    ''' </summary>
    Public Function CatthanhthepTren(cungdang As List(Of Polyline), mienChiuLucList As List(Of Mienchiuluc), dias As List(Of SteelItem), Optional inc As Integer = 30, Optional sts As List(Of SteelSegment) = Nothing) As List(Of List(Of Polyline))
        ' Lap length comes from the first SteelItem's DK times inc, e.g. 30 × 20 = 600, and is
        ' used for every bar in the call.
        Dim kcAnToan = inc * dias.FirstOrDefault.DK
        Dim allCutPls As New List(Of List(Of Polyline))
        ' Lấy danh sách mien am
        Dim mienams = mienChiuLucList.Where(Function(m) m.IsMienAm).ToList

        ' Hash lưu các vị trí đã cắt
        Dim cacvitri As New HashSet(Of Double)
        ' Xử lý từng nhóm 
        For Each oneplhom In cungdang
            ' IndexOf finds the first equal element, so this pairing by position relies on each
            ' polyline appearing once in the list.
            Dim sh As SteelItem = dias(cungdang.IndexOf(oneplhom))
            Dim cutPls As New List(Of Polyline)
            Dim curPl = oneplhom
            Dim cursh = sh.SH
            ' Mark labels advance with IncrementAlphaNumericString, so every cut and remainder
            ' gets its own SH value; the SteelSegment records take a Clone so later label changes
            ' do not alter them.
            Dim nextSh = cursh.IncrementAlphaNumericString
            ' Chia nhỏ từng thanh thép nếu dài hơn chiều dài tối đa
            While curPl.Length > CutSteelJig.MaxSteel
                ' Tính vị trí cắt mới theo Module
                sh.SH = nextSh
                nextSh = nextSh.IncrementAlphaNumericString
                ' Tinhdiemcat returns an X coordinate, not a length, and adds it to cacvitri;
                ' GetCutPoint turns it back into a point on this bar so its distance along the
                ' curve can be measured.
                Dim vitricatkt = Tinhdiemcat(curPl, mienams, cacvitri, sh, inc, sts)
                Dim cutpoint = GetCutPoint(curPl, vitricatkt)
                Dim cutParameter = CType(curPl, Curve).GetDistAtPoint(cutpoint)
                ' A cut at the very start, or past the end by more than 1, gives no usable piece,
                ' so splitting stops and the whole remaining bar is kept as one.
                If cutParameter <= 1 OrElse cutParameter > curPl.Length + 1 Then
                    Exit While
                End If
                Dim subLine = curPl.GetSubcurve(0, cutParameter, 0.1)
                If Not subLine Is Nothing Then
                    cutPls.Add(subLine)
                    ' Only pieces shorter than MaxSteel minus the lap are recorded in sts; these
                    ' records are the offcuts TinhdiemcatModule's TanDung case later tries to
                    ' reuse.
                    If subLine.Length < CutSteelJig.MaxSteel - kcAnToan Then
                        sts.Add(New SteelSegment With {.SteelItem = sh.Clone, .Curve = subLine})
                    End If
                    sh.SH = sh.SH.IncrementAlphaNumericString
                End If
                ' The remainder starts kcAnToan before the cut, producing the lap; if the cut is
                ' within lap length of the start, nothing sensible remains, so the loop stops.
                If cutParameter > kcAnToan + 1 Then
                    curPl = curPl.GetSubcurve(cutParameter - kcAnToan, curPl.Length, 0.1)
                Else
                    Exit While
                End If
            End While
            ' Whatever is left after the loop, whether short enough or abandoned, becomes the last
            ' piece of the bar.
            If Not curPl Is Nothing Then
                If curPl.Length > 0 Then
                    cutPls.Add(curPl)
                    If curPl.Length < CutSteelJig.MaxSteel - kcAnToan Then
                        sts.Add(New SteelSegment With {.SteelItem = sh.Clone, .Curve = curPl})
                    End If
                    sh.SH = sh.SH.IncrementAlphaNumericString
                End If
            End If
            ' Dịch chuyển
            For i As Integer = 0 To cutPls.Count - 1
                ' Every other piece (indices 0, 2, 4…) is lifted 50 units in Y so overlapping
                ' pieces are drawn apart and both stay visible.
                If i Mod 2 = 0 Then
                    Dim cutPl = cutPls(i)
                    cutPl.TransformBy(Matrix3d.Displacement(New Vector3d(0, 50, 0)))
                End If
            Next
            allCutPls.Add(cutPls)
        Next

        Return allCutPls
    End Function


    ''' <summary>
    ''' Same splitting as CatthanhthepTren for bottom bars, with three differences: the
    ''' negative-moment regions are sorted by Start and merged with MienChiuLucExts.Combine first,
    ''' the cut distance is not range-checked, and a bar adds a group only when it produced pieces.
    ''' </summary>
    Public Function CatthanhthepDuoi(plines As List(Of Polyline), mienChiuLucList As List(Of Mienchiuluc), dias As List(Of SteelItem), Optional inc As Integer = 30, Optional sts As List(Of SteelSegment) = Nothing) As List(Of List(Of Polyline))
        Dim kcAnToan = inc * dias.FirstOrDefault.DK
        Dim allCutPls As New List(Of List(Of Polyline))
        ' Lấy danh sách miền có thể cắt
        Dim mienams = mienChiuLucList.Where(Function(m) m.IsMienAm)
        Dim mienams1 = MienChiuLucExts.Combine(mienams.OrderBy(Function(x) x.Start).ToList)
        ' Hash lưu các vị trí đã cắt
        Dim cacvitri As New HashSet(Of Double)

        For Each oneplhom In plines
            Dim sh As SteelItem = dias(plines.IndexOf(oneplhom))
            Dim cutPls As New List(Of Polyline)
            Dim curPl = oneplhom
            Dim cursh = sh.SH
            Dim nextSh = cursh.IncrementAlphaNumericString
            ' Chia nhỏ từng thanh thép nếu dài hơn chiều dài tối đa
            While curPl.Length > CutSteelJig.MaxSteel
                sh.SH = nextSh
                nextSh = nextSh.IncrementAlphaNumericString
                ' Tính vị trí cắt mới theo Module
                Dim vitricatkt = Tinhdiemcat(curPl, mienams1, cacvitri, sh, inc, sts)
                Dim cutpoint = GetCutPoint(curPl, vitricatkt)
                Dim cutParameter = CType(curPl, Curve).GetDistAtPoint(cutpoint)
                Dim subLine = curPl.GetSubcurve(0, cutParameter, 0.1)
                If Not subLine Is Nothing Then
                    cutPls.Add(subLine)
                    If subLine.Length < CutSteelJig.MaxSteel - kcAnToan Then
                        sts.Add(New SteelSegment With {.SteelItem = sh.Clone, .Curve = subLine})
                    End If
                    sh.SH = sh.SH.IncrementAlphaNumericString
                End If
                ' The remainder is kept only if the cut sits more than 1 past the lap length from
                ' the start; otherwise splitting ends here.
                If cutParameter - kcAnToan > 1 Then
                    curPl = curPl.GetSubcurve(cutParameter - kcAnToan, curPl.Length, 0.1)
                Else
                    Exit While
                End If
            End While
            ' Unlike the top version, the remainder is added without a zero-length check.
            If Not curPl Is Nothing Then
                cutPls.Add(curPl)
                If curPl.Length < CutSteelJig.MaxSteel - kcAnToan Then
                    sts.Add(New SteelSegment With {.SteelItem = sh.Clone, .Curve = curPl})
                End If
            End If
            ' Dịch chuyển
            For i As Integer = 0 To cutPls.Count - 1
                If i Mod 2 = 0 Then
                    Dim cutPl = cutPls(i)
                    cutPl.TransformBy(Matrix3d.Displacement(New Vector3d(0, 50, 0)))

                End If
            Next
            If cutPls.Count > 0 Then allCutPls.Add(cutPls)
        Next
        Return allCutPls
    End Function


    ''' <summary>
    ''' Distance below which two cut positions count as clashing: connect plus half of kcAnToan.
    ''' When OverLapSteel is effectively zero it is at least kcAnToan. Example: connect 300 and
    ''' kcAnToan 100 give 350, while connect 40 gives 90, raised to 100.
    ''' </summary>
    Public Function NguongTrungMach(connect As Double, kcAnToan As Double) As Double
        Dim NguongTrung = connect + 0.5 * kcAnToan
        If CutSteelJig.OverLapSteel <= 0.001 Then
            NguongTrung = Math.Max(NguongTrung, kcAnToan)
        End If
        Return NguongTrung
    End Function

    ''' <summary>
    ''' Tests whether any earlier cut X lies within NguongTrungMach of vitri; the Boolean is
    ''' returned as a Double, so a clash comes back as -1 and no clash as 0, which callers use again
    ''' as a Boolean.
    ''' </summary>
    Public Function Any(cacvitri As HashSet(Of Double), vitri As Double, connect As Double, kcAnToan As Double) As Double
        Dim flag = True
        flag = cacvitri.Any(Function(v) Math.Abs(vitri - v) < NguongTrungMach(connect, kcAnToan))
        Return flag
    End Function

    ''' <summary>
    ''' Chooses the X of the next cut on pline. The first candidate is the point MaxSteel along the
    ''' bar, or its end if shorter. Fallbacks, in order, are a module or offcut cut, then a shift
    ''' within the force regions. Each result is finally pushed away from earlier cuts, recorded in
    ''' cacvitri and optionally labelled in the drawing.
    ''' </summary>
    Public Function Tinhdiemcat(pline As Polyline, mienChiuLucList As List(Of Mienchiuluc), cacvitri As HashSet(Of Double), dia As SteelItem, Optional inc As Integer = 30, Optional sts As List(Of SteelSegment) = Nothing) As Double
        Dim connect = inc * dia.DK
        ' Example: MaxSteel 11700 on a 20000 bar gives a first candidate 11700 along the curve;
        ' its X is vitri0.
        Dim cutLength = Math.Min(CutSteelJig.MaxSteel, pline.Length)
        Dim cutPoint = pline.GetPointAtDist(cutLength)
        Dim vitri0 = cutPoint.X
        ' Kiểm tra xem có đang cắt ngay cột hay không
        Dim lstat = mienChiuLucList.Where(Function(x0) x0.End < vitri0 OrElse x0.Start < vitri0).ToList
        MienChiuLucExts.CalculateLengthByPline(lstat, pline, cutPoint.Y)

        ' The label starts as the full-length note, e.g. MaxSteel 11700 gives "(Full 11.7m)";
        ' later branches replace the text when a different rule picks the cut.
        Dim dbtext As New DBText With {
            .Height = 100,
            .TextString = (CutSteelJig.MaxSteel * 0.001).ToString("(Full 0.0m)"),
            .Position = cutPoint
        }
        ' kcAnToan here is the spacing from the settings box tKcViTriCat (100 if unset or
        ' unparsable), not the lap length the callers use under the same name.
        Dim kcAnToan = 100
        If IsNN(MyCommands._ShopThepSettingsWPF) Then
            kcAnToan = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tKcViTriCat.Text, kcAnToan)
        End If
        ' The full-length cut is kept as is when it passes the region test and clashes with no
        ' earlier cut within half the lap.
        If lstat.Any(vitri0, connect) AndAlso Not Any(cacvitri, vitri0, 0.5 * connect, kcAnToan) Then
            ' Vị trí cắt nằm trong miền và không trùng vị trí đã cắt
        Else
            ' Lay vi tri tu mien chiu luc
            cutPoint = GetCutPoint(pline, vitri0)
            ' The candidate is snapped back onto the bar and its distance rounded to 0.1 so module
            ' counts are computed from a clean length.
            cutLength = Math.Round(pline.GetDistAtPoint(cutPoint), 1)
            ' Thử tìm cắt trọn theo Module
            If lstat.Any Then
                Dim temptext = dbtext.TextString
                dia.ObjectIds = New List(Of ObjectId)
                dia.Point3ds = New List(Of Point3d)
                ' ObjectIds and Point3ds are reset before the module search because the TanDung
                ' case fills them with the offcuts it consumes.
                Dim vitricatkt = TinhdiemcatModule(pline, temptext, vitri0, cutLength, lstat, cacvitri, dia, inc, sts)
                cutPoint = GetCutPoint(pline, vitricatkt)
                cutLength = CType(pline, Curve).GetDistAtPoint(cutPoint)
                ' The module result is accepted only if it lies on the bar, passes the region test
                ' and does not clash with earlier cuts; otherwise the region search below runs.
                If cutLength < pline.Length + 1 AndAlso lstat.Any(vitricatkt, connect) AndAlso Not Any(cacvitri, vitricatkt, 0.5 * connect, kcAnToan) Then
                    vitri0 = vitricatkt
                    ' A result equal to a full bar keeps the "Full" label; any other one takes the
                    ' module or reuse text, and the consumed offcuts are attached to the label as
                    ' XData under the "vallaVan.MBT.Connect" application name.
                    If Not Maths.Eq(cutLength, CutSteelJig.MaxSteel, 0.1) Then
                        dbtext.TextString = temptext
                        If dia.ObjectIds.Count > 0 OrElse dia.Point3ds.Count > 0 Then
                            Xdatas.AddXdata(dbtext, "vallaVan.MBT.Connect", "", dia.ObjectIds, dia.Point3ds)
                        End If
                    End If
                    GoTo TiepTuc
                End If
            End If
            ' Tìm trong miền
            If lstat.Any Then
                Dim temptext = dbtext.TextString
                ' First attempt respects earlier cuts; if that position fails the region test, the
                ' search is repeated ignoring earlier cuts.
                Dim vitriMoiC = GetViTriTrongMien(pline, lstat, vitri0, connect, cacvitri, temptext)
                If lstat.Any(vitriMoiC, connect) Then
                    vitri0 = vitriMoiC
                    dbtext.TextString = temptext
                Else
                    vitriMoiC = GetViTriTrongMien(pline, lstat, vitri0, connect, New HashSet(Of Double), temptext)
                    If lstat.Any(vitriMoiC, connect) Then
                        vitri0 = vitriMoiC
                        ' A cut found only by ignoring earlier cuts gets " Check" in its label and
                        ' is coloured red (colour index 1) so it can be reviewed.
                        dbtext.TextString = temptext.Replace(")", " Check)")
                        dbtext.ColorIndex = 1
                    End If
                End If
            End If
        End If
' Every path ends here; the clash check below still runs for positions chosen by the module
' branch.
TiepTuc:
        ' Tránh trùng vị trí đã cắt
        If cacvitri.Any(Function(v) Math.Abs(v - vitri0) < NguongTrungMach(connect, kcAnToan)) Then
            ' Di chuyển cắt ra khỏi vị trí đã cắt
            Dim vitriMoi = (From v In cacvitri
                             Where Math.Abs(v - vitri0) < NguongTrungMach(connect, kcAnToan)
                             Order By Math.Abs(v - vitri0)
                             ).FirstOrDefault
            ' The cut moves to the left of the nearest clashing cut by connect plus kcAnToan, e.g.
            ' an earlier cut at 11000 with connect 300 and spacing 100 moves it to 10600;
            ' FirstOrDefault yields 0 when nothing matches, so an earlier cut at exactly X 0 is
            ' not used.
            If Not vitriMoi = 0 Then vitri0 = vitriMoi - connect - kcAnToan
        End If
        ' PrintCutNote returns -1 when notes are enabled; the label goes on the default layer at
        ' the final X, otherwise the unused DBText is disposed.
        If Not PrintCutNote() = 0 Then
            dbtext.Position = New Point3d(vitri0, dbtext.Position.Y, 0)
            Tbls.SetLayer(dbtext, mdl_setup_sxcad.LA_DEF())
            dbtext.ToDatabase(Nothing, Nothing, -1)
        Else
            dbtext.Dispose()
        End If
        ' Trả về vị trí tọa độ X để tính cắt
        cacvitri.Add(vitri0)
        ' The chosen X is added to cacvitri before returning, so it constrains every later call
        ' that shares this set.
        Return vitri0
    End Function

    ''' <summary>
    ''' Walks the force regions from last to first, tries the region's End (or vitri0 if that is
    ''' further left), and shifts left away from up to two nearby earlier cuts. It returns the first
    ''' position Contains accepts for that region, else vitri0. TextString reports how many shifts
    ''' were made.
    ''' </summary>
    Public Function GetViTriTrongMien(pline As Polyline, miencothecat As List(Of Mienchiuluc), vitri0 As Double, connect As Double, ByRef cacvitri As HashSet(Of Double), ByRef TextString As String) As Double
        Dim vitriRs = vitri0
        Dim kcAnToan = 100
        If IsNN(MyCommands._ShopThepSettingsWPF) Then
            kcAnToan = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tKcViTriCat.Text, kcAnToan)
        End If
        If miencothecat.Any Then
            ' Sao chép và đảo ngược mienams
            Dim reversedMienAms = miencothecat.ToArray.Reverse()
            For Each m1 In reversedMienAms
                ' A cut is never placed beyond the original candidate, so the first piece never
                ' exceeds MaxSteel.
                vitriRs = Math.Min(vitri0, m1.End)
                TextString = "(Di chuyển 1)"
                If Any(cacvitri, vitriRs, 0.5 * connect, kcAnToan) Then
                    Dim vitriMoi = (From v In cacvitri
                                     Where Math.Abs(v - vitriRs) < NguongTrungMach(connect, kcAnToan)
                                     Order By Math.Abs(v - vitriRs)
                                     ).FirstOrDefault
                    ' Each shift moves to connect plus kcAnToan left of the nearest clashing cut;
                    ' e.g. a clash at 9000 with connect 300 and spacing 100 moves the cut to 8600,
                    ' and the second check repeats this once more.
                    If Not vitriMoi = 0 Then
                        vitriRs = vitriMoi - connect - kcAnToan
                        TextString = "(Di chuyển 2)"
                    End If
                    If Any(cacvitri, vitriRs, 0.5 * connect, kcAnToan) Then
                        vitriMoi = (From v In cacvitri
                                     Where Math.Abs(v - vitriRs) < NguongTrungMach(connect, kcAnToan)
                                     Order By Math.Abs(v - vitriRs)
                                     ).FirstOrDefault
                        If Not vitriMoi = 0 Then
                            vitriRs = vitriMoi - connect - kcAnToan
                            TextString = "(Di chuyển 3)"
                        End If
                    End If
                End If
                ' Tìm kiếm vị trí X
                If m1.Contains(vitriRs, connect) Then
                    Return vitriRs ' Trả về kết quả ngay khi thành công
                End If
            Next
        End If
        Return vitri0
    End Function
    ''' <summary>
    ''' Variant of GetViTriTrongMien that uses connect itself as the clash distance and the
    ''' tKcViTriCat value as the extra shift, and takes First of the nearby cuts instead of
    ''' FirstOrDefault.
    ''' </summary>
    Public Function GetViTriTrongMien_Cu(pline As Polyline, miencothecat As List(Of Mienchiuluc), vitri0 As Double, connect As Double, ByRef cacvitri As HashSet(Of Double), ByRef TextString As String) As Double
        Dim vitriRs = vitri0
        Dim kcAnToan = connect
        Dim kcViTriCat = 100
        If IsNN(MyCommands._ShopThepSettingsWPF) Then
            kcViTriCat = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tKcViTriCat.Text, kcViTriCat)
        End If
        If miencothecat.Any Then
            ' Sao chép và đảo ngược mienams
            Dim reversedMienAms = miencothecat.ToArray.Reverse()
            For Each m1 In reversedMienAms
                vitriRs = Math.Min(vitri0, m1.End)
                TextString = "(Di chuyển 1)"
                If Any(cacvitri, vitriRs, 0.5 * kcAnToan, kcViTriCat) Then
                    vitriRs = (From v In cacvitri
                                Where Math.Abs(v - vitriRs) < kcAnToan
                                Order By Math.Abs(v - vitriRs)
                                ).First - kcAnToan - kcViTriCat
                    TextString = "(Di chuyển 2)"
                    If Any(cacvitri, vitriRs, 0.5 * kcAnToan, kcViTriCat) Then
                        vitriRs = (From v In cacvitri
                                Where Math.Abs(v - vitriRs) < kcAnToan
                                Order By Math.Abs(v - vitriRs)
                                ).First - kcAnToan - kcViTriCat
                        TextString = "(Di chuyển 3)"
                    End If
                End If
                ' Tìm kiếm vị trí X
                If m1.Contains(vitriRs, kcAnToan) Then
                    Return vitriRs ' Trả về kết quả ngay khi thành công
                End If
            Next
        End If
        Return vitri0
    End Function

    ''' <summary>
    ''' Returns -1 (True as Double) when the cbDrawCutSteelResult setting reads as true and 0
    ''' otherwise, so callers compare against 0.
    ''' </summary>
    Public Function PrintCutNote() As Double
        If IsNN(MyCommands._ShopThepSettingsWPF) AndAlso MyCommands._ShopThepSettingsWPF.cbDrawCutSteelResult.Text.IsTrue Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Tries each enabled cut style from CutSteelJig.GetCutStyles in order and returns the first X
    ''' that differs from vitri0. TanDung places the cut so the piece matches a stored offcut
    ''' length. The Module cases look for whole multiples of a fraction of MaxSteel. When nothing is
    ''' found the last result, equal to vitri0 within 0.1, is returned.
    ''' </summary>
    Public Function TinhdiemcatModule(pline As Polyline, ByRef TextString As String, vitri0 As Double, cutLength As Double, mienChiuLucList As List(Of Mienchiuluc), cacvitri As HashSet(Of Double), dia As SteelItem, Optional inc As Integer = 30, Optional sts As List(Of SteelSegment) = Nothing) As Double
        Dim kcAnToan = 100
        If IsNN(MyCommands._ShopThepSettingsWPF) Then
            kcAnToan = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tKcViTriCat.Text, kcAnToan)
        End If
        Dim k As Double = 0.5
        Dim vitriRs = vitri0
        Dim connect = inc * dia.DK
        ' Với nhóm cắt Module 
        Dim cutStyles = CutSteelJig.GetCutStyles
        ' With no style set, the original candidate is returned unchanged.
        If Not cutStyles.Any(Function(x) x) Then Return vitri0
        For Each mtruyen In cutStyles
            Select Case mtruyen
                Case CutStyle.TanDung
                    ' Tìm cắt tận dụng theo nhóm thép trong list sts
                    If IsNN(sts) AndAlso sts.Count > 0 Then
                        Try
                            ' Offcuts of the same diameter that still have quantity are grouped by
                            ' length rounded to 0.1, most plentiful first, then shortest first.
                            Dim groups = sts.Where(Function(p) p.SteelItem.DK = dia.DK AndAlso p.SteelItem.SL > 0).
                                GroupBy(Function(x) Math.Round(x.Curve.Length, 1)).
                                OrderBy(Function(x) 0 - x.Sum(Function(x1) x1.SteelItem.SL)).
                                ThenBy(Function(x) Math.Round(x.Key, 1))
                            ' Duyệt các nhóm thép sts
                            For Each thep1 In groups
                                Debug.Print("Length=" & thep1.Key & " Count=" & thep1.Sum(Function(x) x.SteelItem.SL))
                                ' The candidate cut is MaxSteel minus the offcut length along the
                                ' bar; e.g. MaxSteel 11700 and a 3000 offcut group put it 8700
                                ' from the start.
                                Dim vitritk = pline.GetPointAtDist(CutSteelJig.MaxSteel - thep1.Key)
                                Dim mienDau = mienChiuLucList.FirstOrDefault(Function(x) x.Contains(pline.Bounds.Value.MinPoint.X, connect))
                                Dim mienCuoi = mienChiuLucList.LastOrDefault(Function(x) x.Contains(vitritk.X, connect))
                                ' The cut is accepted only if it lies in some region, and the
                                ' piece is longer than that region's width plus connect. The start
                                ' of the bar must also sit in a different region or in none, and
                                ' there must be no earlier cut within half the lap.
                                Dim checkThepCutDai = IsNN(mienCuoi) AndAlso
                                    vitritk.X - pline.Bounds.Value.MinPoint.X > mienCuoi.End - mienCuoi.Start + connect AndAlso
                                    (mienDau Is Nothing OrElse Not Maths.Eq(mienDau.Start, mienCuoi.Start, 0.1)) AndAlso
                                    Not Any(cacvitri, vitritk.X, k * connect, kcAnToan)
                                If checkThepCutDai Then
                                    Dim totalSteels = dia.SL
                                    Dim pointSteels As New List(Of String)
                                    ' Offcuts are consumed until dia.SL bars are covered, reducing
                                    ' each offcut's SL in place; those SL changes persist in sts
                                    ' for later calls. Each consumed offcut's ObjectId is
                                    ' recorded, or its midpoint when it has no ObjectId.
                                    For Each c In thep1
                                        If c.ObjectId.IsNull Then
                                            dia.Point3ds.Add(c.Curve.MidPoint)
                                        Else
                                            dia.ObjectIds.Add(c.ObjectId)
                                        End If
                                        If c.SteelItem.SL >= totalSteels Then
                                            pointSteels.Add("[" & c.SteelItem.SH & "]x" & totalSteels)
                                            c.SteelItem.SL -= totalSteels
                                            totalSteels = 0
                                            Exit For
                                        Else
                                            totalSteels -= c.SteelItem.SL
                                            pointSteels.Add("[" & c.SteelItem.SH & "]x" & c.SteelItem.SL)
                                            c.SteelItem.SL = 0
                                        End If
                                    Next
                                    ' Label example: offcut length 3000 with marks A1 used twice
                                    ' gives "(TD-3 [A1]x2)".
                                    TextString = "(TD-" & (0.001 * thep1.Key).ToString("0.### ") & String.Join(",", pointSteels) & ")"
                                    If TextString.Any("[7]x3") Then
                                        Debug.Print("Stop here")
                                    End If
                                    Return vitritk.X
                                End If
                            Next
                        Finally
                        End Try
                    End If
                ' Module lengths are MaxSteel divided by 3, 2, 6 and 4 for Module39, Module585,
                ' Module195 and Module2925 respectively.
                Case CutStyle.Module39
                    Dim propersteel1 = CutSteelJig.MaxSteel / 3
                    vitriRs = GetViTriModule(pline, propersteel1, cutLength, mienChiuLucList, vitri0, k, connect, cacvitri, TextString)
                    If Not Maths.Eq(vitri0, vitriRs, 0.1) Then Return vitriRs
                Case CutStyle.Module585
                    Dim propersteel1 = 0.5 * CutSteelJig.MaxSteel
                    vitriRs = GetViTriModule(pline, propersteel1, cutLength, mienChiuLucList, vitri0, k, connect, cacvitri, TextString)
                    If Not Maths.Eq(vitri0, vitriRs, 0.1) Then Return vitriRs
                Case CutStyle.Module195
                    Dim propersteel1 = CutSteelJig.MaxSteel / 6
                    vitriRs = GetViTriModule(pline, propersteel1, cutLength, mienChiuLucList, vitri0, k, connect, cacvitri, TextString)
                    If Not Maths.Eq(vitri0, vitriRs, 0.1) Then Return vitriRs
                Case CutStyle.Module2925
                    Dim propersteel1 = 0.25 * CutSteelJig.MaxSteel
                    vitriRs = GetViTriModule(pline, propersteel1, cutLength, mienChiuLucList, vitri0, k, connect, cacvitri, TextString)
                    If Not Maths.Eq(vitri0, vitriRs, 0.1) Then Return vitriRs
            End Select
        Next
        Return vitriRs
    End Function

    ''' <summary>
    ''' Looks for a cut at a whole multiple of ProperSteel that falls inside a region and clears
    ''' earlier cuts. It starts from the smallest multiple not below cutLength and searches upward
    ''' while below the full bar, then downward to 1 × ProperSteel. Example: MaxSteel 11700,
    ''' ProperSteel 3900, cutLength 10000 give 3; the upward search has nothing below 3 − 0.5, and
    ''' the downward one tries 11700, 7800 and 3900.
    ''' </summary>
    Public Function GetViTriModule(pline As Polyline, ProperSteel As Double, cutLength As Double, mienChiuLucList As List(Of Mienchiuluc), vitri As Double, kconnect As Double, connect As Double, ByRef cacvitri As HashSet(Of Double), ByRef TextString As String) As Double
        Dim kcAnToan = 100
        If IsNN(MyCommands._ShopThepSettingsWPF) Then
            kcAnToan = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tKcViTriCat.Text, kcAnToan)
        End If
        ' Tinh toan module cat thep
        Dim mudule As Double = Math.Ceiling(cutLength / ProperSteel)
        ' Tim tu trai sang phai
        While mudule < CutSteelJig.MaxSteel / ProperSteel - 0.5
            Dim cutPoint = pline.GetPointAtDist(mudule * ProperSteel)
            If mienChiuLucList.Any(cutPoint.X, connect) AndAlso
               Not Any(cacvitri, cutPoint.X, kconnect * connect, kcAnToan) Then
                TextString = "(Module " & mudule.ToString("0") & "x" & (0.001 * ProperSteel).ToString("0.##") & ")"
                Return cutPoint.X
            End If
            mudule += 1
        End While
        ' The downward pass restarts from the same multiple and skips multiples that reach past
        ' the end of the bar.
        mudule = Math.Ceiling(cutLength / ProperSteel)
        ' Tim tu phai sang trai
        While mudule > 0.5
            If mudule * ProperSteel < pline.Length Then
                Dim cutPoint = pline.GetPointAtDist(mudule * ProperSteel)
                If mienChiuLucList.Any(cutPoint.X, connect) AndAlso
                Not Any(cacvitri, cutPoint.X, kconnect * connect, kcAnToan) Then
                    TextString = "(Module " & mudule.ToString("0") & "x" & (0.001 * ProperSteel).ToString("0.##") & ")"
                    Return cutPoint.X
                End If
            End If
            mudule -= 1
        End While
        ' vitri is returned unchanged when no multiple qualifies, which TinhdiemcatModule reads as
        ' this style having failed.
        Return vitri
    End Function


    ''' <summary>
    ''' Builds a point at X = vitri at the height the bar has halfway along MaxSteel, then returns
    ''' the point on the curve nearest to it, so X positions can be mapped back to distances along
    ''' the bar.
    ''' </summary>
    Public Function GetCutPoint(currentPline As Polyline, vitri As Double) As Point3d
        'Tim vi tri cat trong Tolerance
        Dim cutpoint2 = currentPline.GetPointAtDist(CutSteelJig.MaxSteel * 0.5)
        Dim pt1 = New Point3d(vitri, cutpoint2.Y, 0)
        Return currentPline.GetClosestPointTo(pt1, False)
    End Function

End Module
End Namespace
