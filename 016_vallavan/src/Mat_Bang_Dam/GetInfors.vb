' Builds steel-region records from steel block references and matches them to plan outlines.
' GetSteelRegions collects INSERT entities, keeps blocks whose name passes the "thep-loai" check
' and whose position lies in a plan's Coordinates50, and hands each one to GetSteelRegion.
' GetSteelRegion derives a centre line and four offset points from the block's L1, L3, D1 and D2
' properties. GetSteelRegion1 turns those points into a rectangle or, for qualifying plans, into
' an outline cut off at the nearest plan edges. The width DAI and the two side lines flow back
' through ByRef parameters into the SteelInfor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.sxBasic

Namespace Mat_Bang_Dam
Friend Module GetInfors

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSteelRegions(plan As Plan, cssall As List(Of SteelRegion)) As List(Of SteelRegion)
        ' A region belongs to the plan when the centre of its boundary's bounding box falls inside
        ' plan.Coordinates; Bounds.Value assumes every boundary has extents.
        Return cssall.Where(Function(x) Coords.Inside(x.Boundary.Bounds.Value.Center, plan.Coordinates)).ToList
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetSteelRegions(plans As List(Of Plan)) As List(Of SteelRegion)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' The selection is limited to block references (DXF type INSERT), and the overload below
        ' opens them.
        Dim ids = EDs.SelectAll(ed, 0, "*INSERT")
        Return ids.GetSteelRegions(plans)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSteelRegions(ids As List(Of ObjectId), plans As List(Of Plan)) As List(Of SteelRegion)
        Dim result As New List(Of SteelRegion)
        If ids.Count = 0 Then Return result

        Dim sinfors As New List(Of SteelInfor)
        ' One document lock and one read transaction cover all blocks, so the BlockReference
        ' stored on each SteelInfor was opened inside this scope.
        Using lock = DOC.LockDocument()
            Dim db As Database = DOC.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' The same CauKienInfor instance is passed to every GetSteelRegion call, so each
                ' SteelInfor takes its TenCK from this one object.
                Dim ukhck As New CauKienInfor
                For Each id As ObjectId In ids
                    Dim br = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    If br Is Nothing Then Continue For
                    Dim strName = br.RealName
                    If strName.Any("thep-loai") Then

                        ' Only the first plan whose Coordinates50 contains the insertion point is
                        ' used, and blocks outside every plan are skipped.
                        Dim plan = plans.FirstOrDefault(Function(x) Coords.Inside(br.Position, x.Coordinates50))
                        If plan IsNot Nothing Then
                            Dim ln1 As Line = Nothing
                            Dim ln2 As Line = Nothing
                            Dim rs = GetSteelRegion(plan, br, ln1, ln2, ukhck)
                            Dim si = rs.SteelInfor
                            ' PlanCentroid is the midpoint of the plan boundary's bounding box,
                            ' not the area centroid.
                            si.PlanCentroid = plan.Boundary.Bounds.Value.MinPoint.MidPointTo(plan.Boundary.Bounds.Value.MaxPoint)
                            si.BlockReference = br
                            result.Add(rs)
                            ' ln1 and ln2 come back only when GetSteelRegion1 cut the region at
                            ' plan edges and the side lengths differ by more than 5, so Max, Min
                            ' and Distance stay unset for plain rectangles.
                            If ln1 IsNot Nothing AndAlso ln2 IsNot Nothing Then
                                si.Max = Math.Max(ln1.Length, ln2.Length)
                                si.Min = Math.Min(ln1.Length, ln2.Length)
                                si.Distance = ln1.StartPoint.MinDist(ln2, False)
                            End If

                        End If
                    End If
                Next
            End Using
        End Using
        Return result

    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Function GetSteelRegion(plan As Plan, br As BlockReference, Optional ukck As CauKienInfor = Nothing) As SteelRegion
        Dim ln1 As Line = Nothing
        Dim ln2 As Line = Nothing
        Return GetSteelRegion(plan, br, ln1, ln2, ukck)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetSteelRegion(plan As Plan, br As BlockReference, ByRef ln1 As Line, ByRef ln2 As Line, Optional ukck As CauKienInfor = Nothing) As SteelRegion
        ' As an example, with position (0,0), rotation 0, L3=100, L1=50, D1=20 and D2=30, this
        ' gives pl1=(100,0), pl2=(-50,0), pup=(0,20) and pdown=(0,-30).
        Dim pl1 = br.Position.Polar(br.Rotation, br.DoubleProperty("L3"))
        Dim pl2 = br.Position.Polar(br.Rotation + Math.PI, br.DoubleProperty("L1"))
        Dim pup = br.Position.Polar(br.Rotation + Math.PI / 2, br.DoubleProperty("D1"))
        Dim pdown = br.Position.Polar(br.Rotation - Math.PI / 2, br.DoubleProperty("D2"))

        Dim si = New SteelInfor(br, If(ukck IsNot Nothing, ukck.TenCK, ""), "1", br.RealName)
        ' The first width is the centre line length, 150 in the example; GetSteelRegion1 may
        ' replace it through ByRef before UpdateThepLoai uses it.
        Dim dai As Double = pl1.Dist2d(pl2)
        Dim bound = GetSteelRegion1(plan, pl1, pl2, pup, pdown, dai, ln1, ln2)
        si.UpdateThepLoai(br.RealName, dai)
        Dim rs = New SteelRegion With {
            .SteelInfor = si,
            .Boundary = bound,
            .Center = New Autodesk.AutoCAD.DatabaseServices.Line(pl1, pl2),
            .P1 = pl1,
            .P2 = pl2
        }
        Try
            ' Explodes the block, keeps curves on layer LA_BT() and joins them within 0.01; any
            ' failure leaves Curve unset instead of aborting the region.
            rs.SteelInfor.Curve = Curves.Explode(br).ToList(Of Curve)(Nothing).Where(Function(x) x.Layer.Eq(LA_BT())).ToCollection().TryCombine(False, 0.01).OfType(Of Curve).FirstOrDefault
        Catch ex As Exception

        End Try
        Return rs

    End Function
    Public Function GetSteelRegion1(plan As Plan, p1 As Point3d, p2 As Point3d, pup As Point3d, pdown As Point3d, ByRef DAI As Double, ByRef ln1 As Line, ByRef ln2 As Line) As Curve
        Dim view = p1.GetVectorTo(p2)
        Dim view1 = pup.GetVectorTo(pdown)

        ' Each corner meets a long side (through pup or pdown along view) with an end line
        ' (through p1 or p2 along view1); the example gives p3=(100,20), p4=(100,-30),
        ' p5=(-50,-30), p6=(-50,20), so DAI=150.
        Dim p3 = Coords.Intersect1(pup, pup + view, p1, p1 + view1)
        Dim p4 = Coords.Intersect1(pdown, pdown + view, p1, p1 + view1)
        Dim p5 = Coords.Intersect1(pdown, pdown + view, p2, p2 + view1)
        Dim p6 = Coords.Intersect1(pup, pup + view, p2, p2 + view1)
        Dim result = Curves.FromVertexs({p3, p4, p5, p6, p3})
        DAI = 0.5 * (p3.Dist2d(p6) + p4.Dist2d(p5))
        result.ColorIndex = 6
        ' Plans flagged IsNN, unless their Xname is XMBMT, get their ends cut at the nearest plan
        ' edges.
        If plan.IsNN AndAlso Not Object.Equals(plan.Xname, "XMBMT") Then

            ' The end edge for p1 is the closest Boundaries50 curve within 500 units, with the
            ' closest plan edge as fallback; dst is chosen the same way for p2.
            Dim src = plan.Boundaries50.OrderBy(Function(x) x.MinDist(p1, False)).FirstOrDefault(Function(x) x.MinDist(p1, False) < 500)
            If src Is Nothing Then
                src = plan.Edges.OrderBy(Function(x) x.MinDist(p1, False)).FirstOrDefault(Function(x) x.MinDist(p1, False) < 500)
            End If
            Dim dst = plan.Boundaries50.OrderBy(Function(x) x.MinDist(p2, False)).FirstOrDefault(Function(x) x.MinDist(p2, False) < 500)
            If dst Is Nothing Then
                dst = plan.Edges.OrderBy(Function(x) x.MinDist(p2, False)).FirstOrDefault(Function(x) x.MinDist(p2, False) < 500)
            End If

            Princ("c1:=" & src.ToXY, "")
            Princ("c2:=" & dst.ToXY, "")
            ' Cutting goes ahead only when both edges exist and src's endpoints lie at distances
            ' from dst that differ by more than 1, so parallel end edges keep the rectangle.
            If src IsNot Nothing AndAlso dst IsNot Nothing AndAlso Not Maths.Eq(src.StartPoint.MinDist(dst, True), src.EndPoint.MinDist(dst, True), 1) Then
                Try
                    ' The long sides are intersected with each end edge and the edges are extended
                    ' to meet them; an exception leaves any corners not yet reassigned at their
                    ' rectangle values.
                    p3 = Coords.Intersect1(pup, pup + view, src.StartPoint, src.EndPoint)
                    p4 = Coords.Intersect1(pdown, pdown + view, src.StartPoint, src.EndPoint)
                    src.MCRTryExtend(p3)
                    src.MCRTryExtend(p4)
                    p5 = Coords.Intersect1(pdown, pdown + view, dst.StartPoint, dst.EndPoint)
                    p6 = Coords.Intersect1(pup, pup + view, dst.StartPoint, dst.EndPoint)
                    dst.MCRTryExtend(p5)
                    dst.MCRTryExtend(p6)
                Catch ex As Exception

                End Try
                Dim l1 = New Line(p3, p6)
                Dim l2 = New Line(p4, p5)

                Dim dbs As New DBObjectCollection
                dbs.Add(src)
                dbs.Add(dst)
                dbs.Add(l1)
                dbs.Add(l2)
                ' Side lines are handed out only for a tapered region, where l1 and l2 differ by
                ' more than 5.
                If Not Maths.Eq(l1.Length, l2.Length, 5) Then
                    ln1 = l1
                    ln2 = l2
                End If

                ' DAI becomes the mean of the two cut side lengths.
                DAI = 0.5 * (p3.Dist2d(p6) + p4.Dist2d(p5))
                Princ("GetSteelRegion: l1/l2=" & l1.Length.ToString & "/" & l2.Length.ToString & " ------DAI=" & DAI.ToString & "/val=" & 0.5 * (p3.Dist2d(p6) + p4.Dist2d(p5)).ToString, "")
                ' When joining yields exactly one curve, it replaces the rectangle and is coloured
                ' green (3); otherwise the magenta (6) rectangle is returned.
                dbs = dbs.TryCombine(False, 0.01)
                If dbs.Count = 1 AndAlso TypeOf dbs(0) Is Curve Then
                    result = TryCast(dbs(0), Curve)
                    result.ColorIndex = 3
                Else
                    Princ("TryCombine result=" & dbs.Count.ToString, "")

                End If
            Else
            End If


        End If

        Return result

    End Function


End Module
End Namespace
