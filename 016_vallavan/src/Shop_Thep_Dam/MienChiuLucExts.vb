' Extension helpers that build support lines and DamBT groups from support circles and beam-layer
' lines, and that reshape lists of Mienchiuluc spans. GenerateBTs draws one downward line under
' each support circle, clusters the lines, and adds top connectors and end posts.
' GetMienChiuLucCCs groups that output into DamBT objects, and GetMienChiuLucs also appends groups
' built from selected line entities. Combine and CombineEx0 merge neighbouring spans in place, so
' the lists they return share the input objects and those objects have already been changed.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic
Imports vallavan.Mat_Bang_Dam

Namespace Shop_Thep_Dam
Module MienChiuLucExts
    <Extension>
    Sub CalculateLengthByPline(mien As List(Of Mienchiuluc), pline As Curve, cutPointY As Double)
        mien.ForEach(Sub(x As Mienchiuluc)
                         x.Vitri0 = pline.GetDistAtPoint(New Point3d(x.Start, cutPointY, 0).GetClosestPointTo(pline, False))
                         x.Vitri1 = pline.GetDistAtPoint(New Point3d(x.End, cutPointY, 0).GetClosestPointTo(pline, False))
                     End Sub)
    End Sub
    <Extension>
    Function Combine(mien As List(Of Mienchiuluc)) As List(Of Mienchiuluc)
        Dim res As List(Of Mienchiuluc) = New List(Of Mienchiuluc)
        For i As Integer = 0 To mien.Count - 1
            res.Add(mien(i))
            Dim index As Integer = i + 1
            While index < mien.Count AndAlso (Maths.Eq(mien(i).End, mien(index).Start) OrElse (Not Maths.Eq(mien(i).End0, 0) AndAlso Maths.Eq(mien(i).End0, mien(index).Start0)))
                mien(i).End = mien(index).End
                index += 1
            End While
            ' Jumps past the absorbed followers, so the For increment lands on the first span that
            ' was not merged.
            i = index - 1
            If i = mien.Count - 1 Then Exit For
        Next
        Return res
    End Function
    <Extension>
    Function CombineEx0(mien As List(Of Mienchiuluc), gois As List(Of Goi), Extents As Extents3d) As List(Of Mienchiuluc)
        Dim melist As List(Of Mienchiuluc) = New List(Of Mienchiuluc)
        Dim remove As List(Of Mienchiuluc) = New List(Of Mienchiuluc)
        For i As Integer = 0 To mien.Count - 1
            ' Spans absorbed by an earlier merge are skipped so they are not returned twice.
            If remove.Contains(mien(i)) Then Continue For
            melist.Add(mien(i))
            'gan goi dau
            If i = 0 Then
                Dim g0 As Goi = gois.FirstOrDefault
                mien(i).Start = Extents.MinPoint.X
            End If
            'gan goi cuoi
            If i = mien.Count - 1 Then
                Dim gN As Goi = gois.LastOrDefault
                mien(i).End = Extents.MaxPoint.X
            End If
            If i <= mien.Count - 2 Then
                Dim n As Mienchiuluc = mien(i + 1)
                Dim goi As Goi = gois.FirstOrDefault(Function(x) Maths.Eq(x.Extents.MinPoint.X, mien(i).End) AndAlso Maths.Eq(x.Extents.MaxPoint.X, n.Start))
                If IsNN(goi) Then
                    ' An absorbed last span is skipped before its End is stretched, so Extents max
                    ' X is used directly.
                    mien(i).End = If(i + 1 = mien.Count - 1, Extents.MaxPoint.X, mien(i + 1).End)
                    remove.Add(n)
                    ' Moves past the absorbed span; with the For increment, the loop resumes two
                    ' positions on.
                    i += 1
                End If
            End If
        Next
        Return melist
    End Function
    <Extension>
    Function Any(mien As List(Of Mienchiuluc), x As Double, connect As Double) As Boolean
        ' True when at least one span passes Contains for x and connect.
        Return mien.Any(Function(m) Contains(m, x, connect))
    End Function
    <Extension>
    Function Contains(m As Mienchiuluc, x As Double, connect As Double) As Boolean
        ' Both points must pass InMien on the same span; with x = 5000 and connect = 800, the
        ' points 5000 and 4200 are tested.
        Return m.InMien(x) AndAlso m.InMien(x - connect)
    End Function
    <Extension>
    Function GetMienChiuLucs(ed As Editor, Optional ids As List(Of ObjectId) = Nothing) As List(Of DamBT)
        ' auto is True whenever IsNN(_ShopThepWPF) is False, otherwise only if the LayerProfile
        ' text contains Auto; it selects the layer filter applied to lines below.
        Dim auto As Boolean = Not IsNN(MyCommands._ShopThepWPF) OrElse MyCommands._ShopThepWPF.LayerProfile.Text.Any("Auto")
        Dim points As List(Of Point3d) = Nothing
        If IsNN(ids) Then
            ' When ids is Nothing, points stays Nothing and GenerateBTs selects every circle on
            ' Goi.Layer in the drawing instead.
            points = ids.Where(Function(x) x.ObjectClass.Name.Any("CIRCLE")).Select(Function(id) id.Clone(Of Circle)).Where(Function(x) mdl_MongDonNew.Eq(x.Layer, Goi.Layer)).Select(Function(x) x.Center).ToList
        End If
        Dim res As List(Of DamBT) = GetMienChiuLucCCs(ed, points)
        Dim lines As List(Of Curve) = New List(Of Curve)
        If IsNN(ids) AndAlso ids.Count > 1 Then
            ' Line entities count only when more than one id was given. In manual mode their layer
            ' must match the LayerBT text; otherwise it must match any name from Defs.LayerBT().
            lines = ids.Where(Function(x) x.ObjectClass.Name.Any("line")).Select(Function(id) id.Clone(Of Curve)).Where(Function(x) If(Not auto AndAlso IsNN(MyCommands._ShopThepWPF), mdl_MongDonNew.Eq(MyCommands._ShopThepWPF.LayerBT.Text, x.Layer), Defs.LayerBT().Any(Function(s) mdl_MongDonNew.Eq(s, x.Layer)))).ToList
        End If
        If lines.Count = 0 Then
            Return res
        End If
        ' Each group from GroupByDist at half MaxGoi becomes one DamBT, appended after the
        ' circle-based ones.
        Dim MaxGoi As Double = CutSteelJig.MaxGoi * 0.5
        Dim groups As List(Of List(Of Curve)) = lines.GroupByDist(MaxGoi)
        For Each item As List(Of Curve) In groups
            Dim bt As DamBT = DamBT.Create(item, MaxGoi)
            res.Add(bt)
        Next
        Return res
    End Function
    <Extension>
    Function GetMienChiuLucCCs(ed As Editor, Optional pts As List(Of Point3d) = Nothing, Optional isFixed As Boolean = False) As List(Of DamBT)
        Dim res As List(Of DamBT) = New List(Of DamBT)
        Dim lines As List(Of Curve) = GenerateBTs(ed, pts)
        If lines.Count = 0 Then
            Return res
        End If
        Dim MaxGoi As Double = CutSteelJig.MaxGoi * 0.5
        If isFixed Then
            Dim bt As DamBT = DamBT.Create(lines, MaxGoi)
            res.Add(bt)
            Return res
        End If
        Dim groups As List(Of List(Of Curve)) = lines.GroupByDist(MaxGoi)
        For Each item As List(Of Curve) In groups
            Dim bt As DamBT = DamBT.Create(item, MaxGoi)
            res.Add(bt)
        Next
        Return res
    End Function
    <Extension>
    Function GenerateBTs(ed As Editor, Optional pts As List(Of Point3d) = Nothing) As List(Of Curve)
        Dim lines As List(Of Curve) = New List(Of Curve)
        If IsNN(pts) AndAlso pts.Count > 0 Then
            Dim ptsX As List(Of Point3d) = New List(Of Point3d)
            For Each pt As Point3d In pts
                ' A point is skipped (empty Then) when an accepted point has X within 100 and lies
                ' under 2000 away in 2D, so near duplicates yield one line of length MaxGoi.
                If ptsX.Any(Function(x) Maths.Eq(x.X, pt.X, 100) AndAlso x.Dist2d(pt) < 2000) Then
                Else
                    lines.Add(New Line(pt, pt.Move(0, -CutSteelJig.MaxGoi, 0)))
                    ptsX.Add(pt)
                End If
            Next
        Else
            'select circle with Goi.Layer
            Dim psr As PromptSelectionResult = ed.SelectAll(New SelectionFilter(New TypedValue() {New TypedValue(0, "Circle"), New TypedValue(8, Goi.Layer)}))
            ' Selection filters on DXF entity type Circle and layer Goi.Layer; circles with radius
            ' 1 or less are ignored.
            If psr.Status = PromptStatus.OK Then
                Using tr As Transaction = Curs.Start
                    Dim centers As List(Of Point3d) = New List(Of Point3d)
                    For Each id As ObjectId In psr.Value.GetObjectIds
                        Dim cir As Circle = tr.GetObject(id, OpenMode.ForRead)
                        If IsNN(cir) AndAlso cir.Radius > 1 Then
                            If (centers.Any(Function(x) Maths.Eq(x.X, cir.Center.X, 100) AndAlso x.Dist2d(cir.Center) < 2000)) Then
                                Continue For
                            End If
                            lines.Add(New Line(cir.Center, cir.Center.Move(0, -CutSteelJig.MaxGoi, 0)))
                            centers.Add(cir.Center)
                        End If
                    Next
                End Using
            End If
        End If
        If lines.Count = 0 Then Return lines
        'grouping yeu cau them luc 1 cai
        Dim Cs As List(Of Curve) = New List(Of Curve)
        ' Clusters here use five times MaxGoi, much wider than the half MaxGoi used for DamBT
        ' grouping.
        Dim MaxGoi As Double = CutSteelJig.MaxGoi * 5
        Dim groups As List(Of List(Of Curve)) = lines.GroupByDist(MaxGoi)
        Dim cao As Double = 700
        ' cao defaults to 700 and takes the tcaoDam value only when that parses above 10.
        If IsNN(MyCommands._ShopThepSettingsWPF) AndAlso Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tcaoDam.Text, 0) > 10 Then cao = Mat_Bang_Dam.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tcaoDam.Text, 0)
        For Each bts As List(Of Curve) In groups
            Dim bt As List(Of Curve) = bts.Clone()
            Dim lx As List(Of Curve) = bt.OrderBy(Function(x) x.MiddleCenter.X).ToList
            Dim ls As List(Of Curve) = bts.OrderBy(Function(x) x.MiddleCenter.X).ToList
            Dim ext As Extents3d = Tao_Thep.DBObjectCollectionExtensions.GetExtents(ls)
            ' Clusters with fewer than four supports add nothing, since the code below indexes the
            ' second, third and third-from-last lines.
            If ls.Count < 4 Then
                Continue For
            End If
            Dim L1 As Line = TryCast(lx.First, Line)
            Dim ln11 As Curve = lx(1)
            Dim ln12 As Curve = lx(2)
            Dim ln21 As Curve = lx(lx.Count - 3)
            Dim ln22 As Curve = lx(lx.Count - 2)
            Dim L2 As Line = TryCast(lx.Last, Line)
            ' Finds the narrowest gap between neighbours; n0 is its left index, and the 0.01
            ' margin keeps the first of equal gaps.
            Dim L As Integer = 100000, n0 As Integer = 0
            For i As Integer = 0 To ls.Count - 2
                If ls(i + 1).MiddleCenter.X - ls(i).MiddleCenter.X < L - 0.01 Then
                    L = CInt(ls(i + 1).MiddleCenter.X - ls(i).MiddleCenter.X)
                    n0 = i
                End If
            Next
            ' Pairs are joined alternately outward while the narrowest gap stays open. With six
            ' supports and n0 = 2, pairs (1,2) and (3,4) are joined. Each joined pair gets a line
            ' across the tops and a copy lifted so its top sits cao above the cluster.
            If n0 > 0 Then
                For k As Integer = 0 To n0 - 1
                    If ((n0 - k) Mod 2) = 1 Then
                        lx.Add(New Line(ls(k).Bounds.Value.MaxPoint, ls(k + 1).Bounds.Value.MaxPoint))
                        lx.Add(lx.Last.Clone)
                        AddColumnItems.Move(lx.Last, New Vector3d(0, ext.MaxPoint.Y + cao - lx.Last.Bounds.Value.MaxPoint.Y, 0))
                    End If
                Next
            End If
            If n0 < ls.Count Then
                For k As Integer = n0 + 1 To ls.Count - 2
                    If (k - n0) Mod 2 = 1 Then
                        lx.Add(New Line(ls(k).Bounds.Value.MaxPoint, ls(k + 1).Bounds.Value.MaxPoint))
                        lx.Add(lx.Last.Clone)
                        AddColumnItems.Move(lx.Last, New Vector3d(0, ext.MaxPoint.Y + cao - lx.Last.Bounds.Value.MaxPoint.Y, 0))
                    End If
                Next
            End If
            ' If no added line joins the second and third supports, the first line is redirected
            ' to end at the second line's start; the right end is handled the same way.
            L1.ColorIndex = 4
            L2.ColorIndex = 5
            If Not lx.Any(Function(x) x.IsConnectedTo(ln11) AndAlso x.IsConnectedTo(ln12)) Then
                L1.EndPoint = ln11.StartPoint
            End If
            If Not lx.Any(Function(x) x.IsConnectedTo(ln22) AndAlso x.IsConnectedTo(ln21)) Then
                L2.EndPoint = ln22.StartPoint
            End If

            ' Posts of height cao rise from the top corners of the cluster extents.
            lx.Add(New Line(ext.TopLeft, ext.TopLeft.Move(0, cao, 0)))
            lx.Add(New Line(ext.TopRight, ext.TopRight.Move(0, cao, 0)))

            Cs.AddRange(lx)
        Next
        Return Cs
    End Function
End Module
End Namespace
