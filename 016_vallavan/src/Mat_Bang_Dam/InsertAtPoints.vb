' Lets the user pick points inside plan outlines and inserts steel along the lines crossing the
' plan through each point. GetInsertPoint finds the plan containing each pick and passes it to
' InsertAtPoint. InsertAtPoint gets the spans from GetCrossingLines and hands each one to
' InsertSteelBlocks.InsertSteel under a document lock. GetCrossingLines casts an infinite vertical
' or horizontal line through the point, pairs its sorted hits on the outer boundary into inside
' spans, and cuts those spans around any holes. The Curve overloads pair spans the same way on a
' bare boundary but skip hole handling.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module InsertAtPoints
    Public Sub GetInsertPoint(isD As Boolean)


        Dim ed = Curs.Editor
        Dim plans = ed.GetPlans(Nothing)
        If plans.Count = 0 Then Return
        Dim opt = ed.GetPoint(vbLf & "Chọn điểm chèn: ")
        While opt.Status = PromptStatus.OK
            Dim p = opt.Value.ToWCS
            Dim plan = plans.FirstOrDefault(Function(x) p.Inside(x.Coordinates50))
            ' A pick outside every plan, or inside a plan named XMBMT, ends the whole prompt loop
            ' rather than asking again.
            If plan Is Nothing Then Return
            If plan.Xname = "XMBMT" Then Return
            InsertAtPoint(p, plan, isD, plan.Xname)

            opt = ed.GetPoint(vbLf & "Chọn điểm tiếp theo: ")
        End While
    End Sub

    Public Function InsertAtPoint(p As Point3d, plan As Plan, isD As Boolean, Xname As String) As List(Of ObjectId)
        Dim rs As New List(Of ObjectId)
        Using Curs.Document.LockDocument
            Try
                Dim Ls = plan.GetCrossingLines(p, isD)
                For Each i In Ls
                    rs.AddIfs(InsertSteelBlocks.InsertSteel(i, plan, Xname, False, Nothing, Nothing))
                Next
            Catch ex As Exception
                ' A failure stops further inserts for this point, but the ids collected before it
                ' are still returned.
                Curs.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        End Using
        Return rs
    End Function
    <Extension> Public Function GetCrossingLines(plan As Plan, p As Point3d, isD As Boolean) As List(Of Curve)
        Dim rs As New List(Of Curve)
        Dim Ls As Line = New Line(p, If(isD, p.Move(0, 1000, 0), p.Move(1000, 0, 0)))
        Ls.ColorIndex = 3
        ' ExtendThis treats the probe as infinite, so its 1000 length only fixes the axis. With
        ' fewer than two hits no span can be formed, so the probe and boundary are highlighted and
        ' nothing is returned.
        Dim Pts = Ls.IntersectWith(plan.Boundary50, Intersect.ExtendThis).ToList
        If Pts.Count < 2 Then
            Ls.ConvertToList.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
            plan.Boundary50.ConvertToList.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
            Return rs
        End If

        ' Hits are paired 0–1, 2–3 as entry and exit points. On a vertical probe every X is equal,
        ' so the order runs top to bottom: Y values 2000, 800, 500, 0 give spans 2000–800 and
        ' 500–0. An odd last hit is dropped.
        Pts = Pts.OrderBy(Function(x) x.X).ThenBy(Function(x) -x.Y).ToList
        Dim LsBM As New List(Of Line)
        For i = 0 To Pts.Count - 1 - 1 Step 2
            Ls = New Line(Pts(i), Pts(i + 1))
            Ls.ColorIndex = 3
            LsBM.Add(Ls)
        Next
        If plan.Holes.Any Then

            For Each bm In LsBM
                Pts = bm.IntersectWith(plan.Holes, Intersect.OnBothOperands, 0.001).ToList
                ' Only hits lying on this segment split it. Pieces whose midpoint falls in a hole,
                ' or that are 700 units or shorter, are discarded.
                For Each l In bm.BreakByPoints(Pts.Where(Function(x) x.MinDist(bm, False) < 0.00001).ToList)
                    If Not plan.Holes.Any(Function(x) l.MidPoint.Inside(x.Coordinates)) Then
                        If l.Length > 700 Then rs.Add(l)
                    End If
                Next
            Next
        Else
            rs.Add(LsBM)
        End If
        GetCrossingLines = rs
    End Function
    <Extension> Public Function GetCrossingLines(planBoundary50 As Curve, p As Point3d) As List(Of Curve)
        ' Combines the vertical and horizontal spans through the same point.
        Return planBoundary50.GetCrossingLines(p, True).Union(planBoundary50.GetCrossingLines(p, False)).ToList
    End Function
    <Extension> Public Function GetCrossingLines(planBoundary50 As Curve, p As Point3d, isD As Boolean) As List(Of Curve)
        Dim rs As New List(Of Curve)

        Dim ln As Line = New Line(p, If(isD, p.Move(0, Math.Min(0.25 * planBoundary50.Bounds.Value.Width, 1000), 0),
                                          p.Move(Math.Min(0.25 * planBoundary50.Bounds.Value.Height, 1000), 0, 0)))
        ln.ColorIndex = 3
        Dim Pts = ln.IntersectWith(planBoundary50, Intersect.ExtendThis).ToList
        If Pts.Count < 2 Then
            ln.MarkupColor(50, MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
            planBoundary50.MarkupColor(150, MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
            Return rs
        End If
        Pts = Pts.OrderBy(Function(x) x.X).ThenBy(Function(x) -x.Y).ToList
        Dim LsBM As New List(Of Line)
        ' Uses the same pairing as the plan overload, but without hole cutting or the length
        ' filter.
        For i = 0 To Pts.Count - 1 - 1 Step 2
            ln = New Line(Pts(i), Pts(i + 1))
            ln.ColorIndex = 3
            LsBM.Add(ln)
            rs.Add(ln)
        Next

        Return rs
    End Function
End Module
End Namespace
