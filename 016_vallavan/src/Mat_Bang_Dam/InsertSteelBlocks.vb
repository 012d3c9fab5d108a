' Places rebar block references along curves in the current AutoCAD drawing. The plan-based
' InsertSteel reads a bar spec and length from UI text boxes chosen by Xname and finds the plan
' edges parallel to the bar on each side. When the bar spans two parallel crossing edges and only
' one side edge is found, it builds a mirrored second bar and calls itself once more with repeated
' set. It then hands the side distances to the low-level InsertSteel, which makes sure the block
' definition exists, inserts it at the curve midpoint along the tangent, and sets its scale,
' dynamic properties and attributes in a single transaction.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Imports vallavan.Coords
Imports vallavan.Mat_Bang_Dam
Imports System.Windows.Controls

Namespace Mat_Bang_Dam
Public Module InsertSteelBlocks

    ''' <summary>
    ''' Low-level insert: returns the new block reference id, or ObjectId.Null when the curve is too
    ''' short or the block definition cannot be found even after Khoi_Tao_sxcad runs.
    ''' </summary>
    Public Function InsertSteel(cv As Curve, Xname As String, str As String, L As String, right_up_d1 As Double, left_down_d2 As Double, Optional blkname As String = "", Optional princ As Boolean = False, Optional moveup As Double = -0.25) As ObjectId

        InsertSteel = ObjectId.Null
        ' Curves shorter than 5 drawing units are ignored.
        If cv.Length < 5 Then Exit Function

        '-------------------- Khoi tao ------------------------
        Dim ds = str.[Rem]("d", "").SplitToDouble("a", "@")
        ' The first and last numbers split from str on "a" or "@" become d and a, so a spec such
        ' as 12a200 gives d 12 and a 200.
        Dim d As Double = ds.FirstOrDefault()
        Dim a As Double = ds.LastOrDefault()
        Dim lth As String = ""
        ' A length written with d is a multiple of the bar size, rounded: 40d with d 12 gives 480.
        ' A plain positive number is used as is; otherwise lth stays empty and no length is set
        ' below.
        If L.Any("d") Then
            lth = Math.Round(L.[Rem]("d").ToDouble() * d, 1).ToString("0")
        Else
            If L.ToDouble() > 0 Then lth = L
        End If


        ' Rules are applied in order so the last match wins: XMBLT gives LOAI 2 even when d is
        ' under 10.
        If blkname = "" Then
            blkname = "THEP-LOAI 1"
            If d < 10 Then blkname = "THEP-LOAI 3"
            If Xname = "XMBLT" Then blkname = "THEP-LOAI 2"
        End If
        If princ Then _
            EDs.Princ("Xname=" & Xname & " str=" & str & " d=" & d & "/a=" & a & " right/left=" & right_up_d1 & "/" & left_down_d2 _
                                        & " blkname=" & blkname)


        '------------------ Kiem tra block thep ton tai---------------

        Dim db = HostApplicationServices.WorkingDatabase
        Dim id = Tbls.Search(db, blkname, Tbls.TBType.Block)
        ' The block is searched again after Khoi_Tao_sxcad. If it is still absent, ObjectId.Null
        ' is returned and nothing is drawn.
        If id = ObjectId.Null Then
            Call Khoi_Tao_sxcad()
            id = Tbls.Search(db, blkname, Tbls.TBType.Block)
        End If
        If id = ObjectId.Null Then Exit Function


        Using tr = StartTransaction(db)
            Dim bt As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim br As New BlockReference(cv.MidPoint, id)
            ' The tangent at the midpoint sets the rotation, and ToNorth then turns bars that
            ' would point left half a turn so their text reads upright.
            Dim v = cv.GetFirstDerivative(br.Position)
            br.Rotation = v.Angle
            ToNorth(br)

            ' The reference is added to the database before its attributes are initialised and
            ' set, so InsertSteel already holds its id.
            InsertSteel = br.ToDatabase(tr, bt)
            Dim AttsDic As List(Of AttributeReference) = br.Initial(tr, db)
            ' Default scale is 50. A height text box value above 1 overrides it as value / 2.5, so
            ' 125 gives 50. The box comes from theplop for XMBLD/XMBLT and from thepmien
            ' otherwise. Scaling is about the insertion point, so the block stays on the midpoint.
            Dim sc As Double = 50
            Dim tbw As TextBox = If(Xname = "XMBLD" OrElse Xname = "XMBLT",
                MyCommands.theplop.tbChieuCao, MyCommands.thepmien.tbChieuCao)
            If tbw.Text.ToDouble > 1 Then sc = tbw.Text.ToDouble / 2.5
            br.TransformBy(Matrix3d.Scaling(sc, br.Position))
            ' L1 and L3 each get half the curve length, matching the insertion at the curve
            ' midpoint.
            br.SetPros("L1", 0.5 * cv.Length, "L3", 0.5 * cv.Length)
            If lth.ToDouble > 0.001 Then
                br.SetPros("L4", lth.ToDouble, "L5", lth.ToDouble)
                br.Attribute("M", lth)
            End If
            ' %%C is the AutoCAD diameter symbol code placed before the bar spec.
            br.SetAttributes("DKT", "%%C" & str, "KHT", "*")
            If princ Then EDs.Princ("br.pos=" & br.Position.ToXY & " rot=" & br.Rotation * 180 / PI)

            Dim p0 = br.Position
            Dim p1 = br.Position.Polar(br.Rotation, 1000)
            ' D1 and D2 hold the distances to the side edges, right/up and left/down of the bar.
            br.SetPros("D1", right_up_d1, "D2", left_down_d2)
            ' The block is shifted along its own Y axis by moveup times the full width. With D1
            ' 300, D2 500 and moveup -0.25 it moves -200. D1 becomes 500 and D2 becomes 300, so
            ' their sum of 800 is kept and the side references still land on the edges.
            If Not Maths.Eq(moveup, 0) Then
                'Offset block up or down
                Dim pc1 = br.Position
                Dim l1 = moveup * (right_up_d1 + left_down_d2)
                Dim pc2 = pc1 + l1 * Vector3d.YAxis.TransformBy(br.BlockTransform).GetNormal()
                ' When the shift would be purely horizontal toward +X, its sign is flipped, so
                ' bars lying vertically are shifted toward -X.
                If Maths.Eq(pc2.Y, br.Position.Y) AndAlso pc2.X > br.Position.X Then _
                    moveup = -moveup

                br.TransformBy(Matrix3d.Displacement(moveup * (right_up_d1 + left_down_d2) * Vector3d.YAxis.TransformBy(br.BlockTransform).GetNormal()))
                br.SetPros("D1", right_up_d1 - moveup * (right_up_d1 + left_down_d2),
                    "D2", left_down_d2 + moveup * (right_up_d1 + left_down_d2))
            End If

            ' RANGE is ON unless this is an XMBMT bar using a block name containing 1. That bar is
            ' tagged with xdata as "Thep Cau Tao", gets KHT "CT" and has RANGE OFF.
            Dim range = "ON"
            If Xname = "XMBMT" AndAlso blkname.Any("1") Then
                range = "OFF"
                br.AddXdata("MIVELIA.MBD.TCT", "Thep Cau Tao")
                br.Attribute("KHT", "CT")
            End If
            br.SetPros("RANGE", range)
            ' Without the commit, the insert and all property changes are discarded when the
            ' transaction is disposed.
            tr.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Angles from just over 90° up to just over 270° (PI/1000 is 0.18°) lose 180°: 180° becomes 0°
    ''' and 270° becomes 90°, while exactly 90° is kept. The return value tells whether the flip
    ''' happened, tested on the original angle.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToNorth(br As BlockReference) As Boolean
        Dim a = br.Rotation
        If a > PI / 2 + PI / 1000 AndAlso a < 3 * PI / 2 + PI / 1000 Then br.Rotation -= PI
        Return a > PI / 2 + PI / 1000 AndAlso a < 3 * PI / 2 + PI / 1000
    End Function

    ''' <summary>
    ''' Chèn thép bề mặt
    ''' </summary>
    ''' <param name="cv">Đường border</param>
    ''' <param name="plan"></param>
    ''' <param name="Xname">Block name</param>
    ''' <param name="repeated">Đã chèn lần đầu</param>
    ''' <param name="left">left hole</param>
    ''' <param name="right">right hole</param>
    ''' <returns></returns>
    Public Function InsertSteel(cv As Curve, plan As Plan, Xname As String, Optional repeated As Boolean = False, Optional left As Curve = Nothing, Optional right As Curve = Nothing) As List(Of ObjectId)

        'theplop -> tbMLT tbMLD DLT DLD
        'thepmien -> tbMMT tbMMD DMT DMD
        Dim steelCv = cv, midPt, endPt As Point3d, tangent As Vector3d,
            leftCv = left, rightCv = right

        ' Returns every id inserted, including those from the recursive second-bar call; it is
        ' empty when no side edges are found.
        Dim result As New List(Of ObjectId)
        ' Xname selects the spec and length boxes; any name other than XMBLD, XMBMT or XMBMD,
        ' including XMBLT, uses DLT and tbMLT.
        Dim thep = MyCommands.theplop.DLT.Text
        If Xname = "XMBLD" Then thep = MyCommands.theplop.DLD.Text
        If Xname = "XMBMT" Then thep = MyCommands.thepmien.DMT.Text
        If Xname = "XMBMD" Then thep = MyCommands.thepmien.DMD.Text
        Dim chieudai = MyCommands.theplop.tbMLT.Text
        If Xname = "XMBLD" Then chieudai = MyCommands.theplop.tbMLD.Text
        If Xname = "XMBMT" Then chieudai = MyCommands.thepmien.tbMMT.Text
        If Xname = "XMBMD" Then chieudai = MyCommands.thepmien.tbMMD.Text

        Dim ds = thep.[Rem]("d", "").SplitToDouble("a", "@")
        Dim d As Double = ds.FirstOrDefault()
        Dim a As Double = ds.LastOrDefault()


        midPt = steelCv.MidPoint
        tangent = steelCv.GetFirstDerivative(midPt)
        ' The tangent is turned to point upward so that left and right do not depend on which way
        ' the curve was drawn.
        If tangent.Y < 0 Then tangent = tangent.Negate()


        ' endPt is the midpoint plus the chord, again turned upward; midPt→endPt is the reference
        ' line for the IsLeft side tests.
        endPt = midPt + If(
            steelCv.StartPoint.GetVectorTo(steelCv.EndPoint).Y < 0,
            -steelCv.StartPoint.GetVectorTo(steelCv.EndPoint),
            steelCv.StartPoint.GetVectorTo(steelCv.EndPoint))

        ' Plan edges crossing the bar; lfts and rgts are the crossing edges nearest its start and
        ' end, if within 500.
        Dim cvs = plan.Edges.
        Where(Function(x) x.IntersectP(steelCv, Intersect.OnBothOperands)).ToList()
        Dim lfts = cvs.OrderBy(Function(x) x.MinDist(steelCv.StartPoint, False)).
        FirstOrDefault(Function(x) x.MinDist(steelCv.StartPoint, False) < 500)
        Dim rgts = cvs.OrderBy(Function(x) x.MinDist(steelCv.EndPoint, False)).
        FirstOrDefault(Function(x) x.MinDist(steelCv.EndPoint, False) < 500)


        Dim perpLine = New Line(midPt, endPt)
        ' Rotating a quarter turn about midPt makes perpLine run across the bar.
        perpLine.TransformBy(Matrix3d.Rotation(PI / 2, Vector3d.ZAxis, midPt))

        'find left/right
        Dim found = False
        If Not found Then
            ' Side edges supplied by the caller are kept. Otherwise the nearest edge to midPt that
            ' is parallel to the tangent (tolerance 0.1) on that side of the reference line is
            ' taken. Points on the line count as right.
            If leftCv Is Nothing Then leftCv = plan.Edges.
            Where(Function(x) x.StartPoint.IsLeft(midPt, endPt) AndAlso x.StartPoint.GetVectorTo(x.EndPoint).
                IsParallelTo(tangent, New Tolerance(0.1, 0.1))).OrderBy(Function(x) x.MinDist(midPt, True)).FirstOrDefault()

            If rightCv Is Nothing Then rightCv = plan.Edges.
            Where(Function(x) Not x.StartPoint.IsLeft(midPt, endPt) AndAlso x.StartPoint.GetVectorTo(x.EndPoint).
                IsParallelTo(tangent, New Tolerance(0.1, 0.1))).OrderBy(Function(x) x.MinDist(midPt, True)).FirstOrDefault()
            'end find left/right
        Else
            Dim debugPt = Maths.Eq(midPt.X, 106970.4113, 0.1) AndAlso Maths.Eq(midPt.Y, 179579.3513, 0.1)
            If debugPt Then
                steelCv.ToDatabase
                perpLine.ToDatabase
                If Not leftCv Is Nothing Then Princ(leftCv.ToXY())
                If Not rightCv Is Nothing Then Princ(rightCv.ToXY())
            End If
            If leftCv Is Nothing Then
                Dim l1 As IOrderedEnumerable(Of Curve) = plan.Edges.
                Where(Function(x) x.StartPoint.IsLeft(midPt, endPt) AndAlso x.StartPoint.GetVectorTo(x.EndPoint).
                    IsParallelTo(tangent, New Tolerance(0.1, 0.1))).OrderBy(Function(x) x.MinDist(midPt, True))
                leftCv = l1.FirstOrDefault()
                If l1.Count > 1 AndAlso Not perpLine.IntersectP(leftCv, Intersect.ExtendThis) Then
                    If debugPt AndAlso Not leftCv Is Nothing Then Princ("InsertSteel: left1: " & leftCv.ToXY)
                    If debugPt Then Princ("InsertSteel: left p0/1=" & midPt.ToXY(endPt))
                    Dim nextCv = l1.FirstOrDefault(Function(x) x <> leftCv AndAlso x.MidPoint().MinDist(leftCv, True) < 1000 AndAlso x.MidPoint().MinDist(leftCv, True) > 10)
                    If Not nextCv Is Nothing AndAlso Maths.Eq(nextCv.MidPoint().MinDist(leftCv, True), leftCv.MidPoint().MinDist(nextCv, True), 0.1) Then _
                        leftCv = nextCv
                End If

            End If
            If rightCv Is Nothing Then
                Dim l1 As IOrderedEnumerable(Of Curve) = plan.Edges.
                Where(Function(x) Not x.StartPoint.IsLeft(midPt, endPt) AndAlso x.StartPoint.GetVectorTo(x.EndPoint).
                    IsParallelTo(tangent, New Tolerance(0.1, 0.1))).OrderBy(Function(x) x.MinDist(midPt, True))
                rightCv = l1.FirstOrDefault()
                If l1.Count > 1 AndAlso Not perpLine.IntersectP(rightCv, Intersect.ExtendThis) Then
                    If debugPt AndAlso Not rightCv Is Nothing Then Princ("InsertSteel: right1: " & rightCv.ToXY)
                    If debugPt Then Princ("InsertSteel: right p0/1=" & midPt.ToXY(endPt))
                    Dim nextCv = l1.FirstOrDefault(Function(x) x <> rightCv AndAlso x.MidPoint().MinDist(rightCv, True) < 1000 AndAlso x.MidPoint().MinDist(rightCv, True) > 10)
                    If Not nextCv Is Nothing AndAlso Maths.Eq(nextCv.MidPoint().MinDist(rightCv, True), rightCv.MidPoint().MinDist(nextCv, True), 0.1) Then _
                        rightCv = nextCv
                End If

            End If
            If debugPt AndAlso Not leftCv Is Nothing Then Princ("InsertSteel: found left: " & leftCv.ToXY)
            If debugPt AndAlso Not rightCv Is Nothing Then Princ("InsertSteel: found right: " & rightCv.ToXY)
        End If
        ' odt holds when the bar ends on two crossing edges that are parallel to each other.
        Dim odt = lfts IsNot Nothing AndAlso rgts IsNot Nothing AndAlso
                lfts.StartPoint.GetVectorTo(lfts.EndPoint).IsParallelTo(
                rgts.StartPoint.GetVectorTo(rgts.EndPoint), New Tolerance(0.1, 0.1))
        ' Applies only on the first call when exactly one side edge was found; repeated stops
        ' further recursion.
        If odt AndAlso Not repeated AndAlso (
                        (leftCv Is Nothing AndAlso Not rightCv Is Nothing) OrElse
                        (Not leftCv Is Nothing AndAlso rightCv Is Nothing)
                ) Then
            'Xly lap chen hop thu hai
            'Phai tu dong lay dt.left/ dt.right side
            Dim l, r As Curve
            l = Nothing : r = Nothing
            ' The missing side is the found side mirrored through midPt, a half turn about it; l
            ' keeps a copy for the second bar.
            If leftCv Is Nothing AndAlso Not rightCv Is Nothing Then
                leftCv = TryCast(rightCv.Clone(), Curve)
                leftCv.TransformBy(Matrix3d.Mirroring(midPt))
                l = TryCast(leftCv.Clone(), Curve)
            End If
            If Not leftCv Is Nothing AndAlso rightCv Is Nothing Then
                rightCv = TryCast(leftCv.Clone, Curve)
                rightCv.TransformBy(Matrix3d.Mirroring(midPt))
                l = TryCast(rightCv.Clone, Curve)
            End If


            'Container Area
            Dim ll = If(lfts.Length < rgts.Length, lfts, rgts)        'short : must calc MidPoint for
            ' ll is the shorter crossing edge and lr the longer one; with equal lengths ll is
            ' rgts.
            Dim lr = If(lfts.Length < rgts.Length, rgts, lfts)        'long
            Dim lcp = ll.MidPoint
            Dim cld = lr.GetClosestPointTo(lcp, False)
            ' Continues only when the point of lr closest to ll's midpoint lies within lr, the
            ' same distance-sum test as InsideP.
            If Maths.Eq(cld.Dist2d(lr.StartPoint) + cld.Dist2d(lr.EndPoint), lr.Length(), 0.1) Then
                Dim lr_cs = ll.StartPoint.GetClosestPointTo(lr, False)
                Dim lr_ce = ll.EndPoint.GetClosestPointTo(lr, False)
                Dim lrm = Coords.Near(lr.MidPoint(), lr_cs, lr_ce)
                Dim lrs = lr.StartPoint.MidPointTo(lrm, 0.5)
                Dim lre = lr.EndPoint.MidPointTo(lrm, 0.5)

                ' far is whichever of lrs and lre lies farther from cld, on the stretch of the
                ' long edge away from the short one.
                Dim far = Coords.Far(cld, lrs, lre)

                Dim shiftedCv = TryCast(steelCv.Clone, Curve)
                ' The copied bar is moved sideways until it passes through far.
                shiftedCv.TransformBy(Matrix3d.Displacement(far.GetClosestPointTo(shiftedCv, True).GetVectorTo(far)))

                Dim near = Coords.Near(far + Coords.Near(far, lr_cs, lr_ce).GetVectorTo(far), lr.StartPoint, lr.EndPoint)
                r = TryCast(l.Clone, Curve)
                ' r is l moved so that it passes through near, the lr end point chosen from a
                ' point past far.
                r.TransformBy(Matrix3d.Displacement(near.GetClosestPointTo(r, True).GetVectorTo(near)))

                ' The shifted bar is extended to the 50 boundary: to the one hit, or to both hits
                ' when they are over 10 apart.
                Dim hits = shiftedCv.IntersectWithTol(plan.Boundary50, 10)
                If hits.Count = 1 Then _
                        shiftedCv.MCRTryExtend(hits(0))
                If hits.Count = 2 AndAlso hits(0).Dist2d(hits(1)) > 10 Then _
                        shiftedCv.MCRTryExtend(hits(0)) : shiftedCv.MCRTryExtend(hits(1))

                ' Recursion with repeated True and l and r given skips the side search and this
                ' branch.
                Dim ss = InsertSteel(shiftedCv, plan, Xname, True, l, r)
                If ss.Any Then
                    result.AddIf(ss)
                End If
            End If
        End If

        ' When a side is still missing, the midpoint, reference line, bar and plan edges are
        ' marked for inspection and no block is inserted for this bar.
        If leftCv Is Nothing OrElse rightCv Is Nothing Then
            Princ("left=" & leftCv.ToXY & " right=" & rightCv.ToXY)
            MarkupExtensions.Markup(New List(Of Point3d) From {midPt, endPt})
            MarkupExtensions.Markup(steelCv.ConvertToList())
            MarkupExtensions.Markup(plan.Edges)
        End If

        If Not leftCv Is Nothing AndAlso Not rightCv Is Nothing Then
            ' The right-side distance feeds D1 and the left-side distance feeds D2. An empty block
            ' name applies the naming rules, and moveup 0 leaves the block centred on the curve.
            result.AddIf(InsertSteel(steelCv, Xname, thep, chieudai, rightCv.MinDist(midPt, True), leftCv.MinDist(midPt, True), "", False, 0))
        End If

        Return result
    End Function

    ''' <summary>
    ''' p counts as on segment p1–p2 when its two distances sum to the segment length: for p1 (0,0)
    ''' and p2 (10,0), p (4,0) gives 4+6=10 and is inside, while p (4,3) gives 5+6.71 and is not.
    ''' </summary>
    Public Function InsideP(p As Point3d, p1 As Point3d, p2 As Point3d, Optional tol As Double = 0.001) As Boolean
        Return Maths.Eq(p.Dist2d(p1) + p.Dist2d(p2), p1.Dist2d(p2), tol)
    End Function

End Module

End Namespace
