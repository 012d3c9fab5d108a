' Packs polyline pieces one at a time into a rectangular w by h margin, keeping track of the space
' still free. The constructor builds the rectangle and a region copy of it. Each Append call gets
' candidate placements from RotateInMargin and keeps the first one that fits. On success it
' records the piece and subtracts it from MarginRegion. It then rebuilds Margin and MarginOffset
' from the remaining area, so every later call sees only the space left.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Panel_in_place
Public Class PanelInPlace
    Public Margin, MarginOffset, MarginOrigin As Polyline
    Public DBs As List(Of Polyline)
    Public DBNames As New List(Of String)
    Public miniDBs As List(Of Polyline)
    Public PTs As Point3dCollection
    Public OffsetPTs As Point3dCollection
    Public Areas As List(Of Double)
    Public TotalArea As Double = 0.0#
    ''' <summary>
    ''' The defaults come from stored settings with a fallback of 0.6, but the constructor always
    ''' overwrites both h and w.
    ''' </summary>
    Dim h As Double = CDbl(Regs.Get("vallaVan\\PIP", "Height", 0.6, Nothing))
    Dim w As Double = CDbl(Regs.Get("vallaVan\\PIP", "Width", 0.6, Nothing))
    Public Origin As Point3d
    Public MarginRegion As Region


    Public Sub New(ByVal p0 As Point3d, ByVal _w As Double, ByVal _h As Double)
        w = _w
        h = _h
        Margin = New Polyline(4)
        Margin.AddVertexAt(0, New Point2d(p0.X, p0.Y), 0, 0, 0)
        Margin.AddVertexAt(1, New Point2d(p0.X + w, p0.Y), 0, 0, 0)
        Margin.AddVertexAt(2, New Point2d(p0.X + w, p0.Y + h), 0, 0, 0)
        Margin.AddVertexAt(3, New Point2d(p0.X, p0.Y + h), 0, 0, 0)
        Margin.Closed = True
        Origin = p0

        MarginRegion = Margin.ToRegion()
        MarginRegion.ColorIndex = 251
        ' Candidates are tested against this slightly offset outline (0.001 × w, so 0.0006 when w
        ' is 0.6) rather than against Margin itself.
        MarginOffset = TryCast(Curves.GetFirstOffset(Margin, 0.001 * w), Polyline)
        MarginOrigin = TryCast(Margin.Clone(), Polyline)
        DBs = New List(Of Polyline)
        miniDBs = New List(Of Polyline)
        Areas = New List(Of Double)
        PTs = New Point3dCollection
    End Sub

    Public Property Name As String

    ''' <summary>
    ''' If the region cannot be turned into a single polyline, nothing is placed and the call
    ''' returns False.
    ''' </summary>
    Public Function Append(ByVal rg As Region, Optional ByVal Rectang As Boolean = True, Optional rName As String = "") As Boolean
        Dim pline As Polyline = TryCast(Curves.ToPolylineSingle(rg), Polyline)

        If pline IsNot Nothing Then
            Return Append(pline, Rectang, rName)

        End If
        Return False

    End Function
    Public Function Append(ByVal pl As Polyline, Optional ByVal Rectang As Boolean = True, Optional rName As String = "") As Boolean
        ' The centre is taken before the piece is moved, so PTs stores where the input piece was,
        ' not where it was placed.
        Dim PTContain As Point3d = pl.MiddleCenter
        Dim kq As Boolean = False
        Dim pltt As Polyline = Nothing
        ' The tiny tolerance lets an exact fill pass: with w = h = 0.6, a piece may be added while
        ' the total stays below 0.36 × 1.0000000001. A Nothing margin means the space is used up.
        If Margin IsNot Nothing AndAlso MarginOffset IsNot Nothing AndAlso TotalArea + pl.Area < w * h * 1.0000000001 Then
            Dim plines As List(Of Polyline) = RotateInMargin(Margin, pl)
            For Each candidate As Polyline In plines
                ' Candidates are tried in the order RotateInMargin produced them. The first one
                ' that lies within the offset outline without crossing it, and that crosses none
                ' of the placed pieces' offset copies, is taken.
                If ((candidate.MiddleCenter.Inside(MarginOffset.Bounds.Value)) AndAlso (Not Curves.IntersectP(candidate, MarginOffset, Intersect.OnBothOperands))) Then
                    Dim ith As Boolean = False
                    If DBs.Count > 0 Then
                        For Each item As Polyline In miniDBs
                            If Curves.IntersectP(candidate, item, Intersect.OnBothOperands) Then
                                ith = True
                                Exit For
                            End If
                        Next
                    End If
                    If ith Then Continue For
                    pltt = candidate
                    kq = True
                    Exit For
                End If
            Next
        Else
            Return False
        End If
        If kq Then
            Dim rrt As Region = pltt.ToRegion
            If rrt IsNot Nothing Then

                DBs.Add(pltt)
                DBNames.Add(rName)
                ' Overlap checks use this copy, offset by 0.0001 × w with the opposite sign to the
                ' margin offset, instead of the placed piece itself.
                miniDBs.Add(TryCast(Curves.GetFirstOffset(pltt, -0.0001 * w), Polyline))
                Areas.Add(pltt.Area)
                TotalArea += pltt.Area
                MarginRegion.BooleanOperation(BooleanOperationType.BoolSubtract, rrt)
                ' Once the remaining area drops to 0.00001 or less, Margin becomes Nothing, so
                ' every later Append returns False.
                Margin = If(MarginRegion.Area > 0.00001, TryCast(Curves.ToPolylineSingle(MarginRegion), Polyline), Nothing)
                MarginOffset = If(Margin Is Nothing, Nothing, TryCast(Curves.GetFirstOffset(Margin, 0.001 * w), Polyline))
                PTs.Add(PTContain)
            Else
                kq = False
            End If
        End If
        Return kq
    End Function

    ''' <summary>
    ''' Builds candidates by moving each vertex of the piece onto each vertex of the margin. Each
    ''' copy is then rotated about that margin vertex so the piece's edge leaving the vertex lines
    ''' up with a margin edge. A copy is kept only if its moved centre falls inside the margin
    ''' outline.
    ''' </summary>
    Private Function RotateInMargin(ByVal margin As Polyline, ByVal pline As Polyline) As List(Of Polyline)
        Dim plines As List(Of Polyline) = New List(Of Polyline)
        ' The first point is appended to close each loop, so the last index pairs a vertex with
        ' the one after it.
        Dim ptlist As Point3dCollection = Curves.Coordinates(pline) : ptlist.Add(ptlist(0))
        Dim margins As Point3dCollection = Curves.Coordinates(margin) : margins.Add(margins(0))
        Dim pt0 As Point3d = pline.MiddleCenter
        For i = 0 To margins.Count - 1
            For j = 0 To ptlist.Count - 1
                Dim mt As Matrix3d = Matrix3d.Displacement(ptlist(j).GetVectorTo(margins(i)))
                Dim mr As Matrix3d = Matrix3d.Rotation(Coords.Angle2d(margins(i), margins(If(i < margins.Count - 1, i + 1, 0))) - Coords.Angle2d(ptlist(j), ptlist(If(j < ptlist.Count - 1,
                                    j + 1, 0))), pline.Normal, margins(i))
                If Coords.Inside(pt0.TransformBy(mt).TransformBy(mr), margins) Then
                    Dim pl As Polyline = TryCast(pline.Clone(), Polyline)
                    pl.TransformBy(mt)
                    pl.TransformBy(mr)
                    plines.Add(pl)
                End If
            Next
        Next
        ' This second pass walks the margin vertices backwards and aligns with the previous margin
        ' edge, giving the mirrored set of orientations after the forward ones.
        For i = margins.Count - 1 To 0 Step -1
            For j = 0 To ptlist.Count - 1
                Dim mt As Matrix3d = Matrix3d.Displacement(ptlist(j).GetVectorTo(margins(i)))
                Dim mr As Matrix3d = Matrix3d.Rotation(Coords.Angle2d(margins(i), margins(If(i > 0, i - 1, margins.Count - 1))) - Coords.Angle2d(ptlist(j), ptlist(If(j < ptlist.Count - 1,
                                    j + 1, 0))), pline.Normal, margins(i))
                If Coords.Inside(pt0.TransformBy(mt).TransformBy(mr), margins) Then
                    Dim pl As Polyline = TryCast(pline.Clone(), Polyline)
                    pl.TransformBy(mt)
                    pl.TransformBy(mr)
                    plines.Add(pl)
                End If
            Next
        Next
        Return plines
    End Function
End Class
End Namespace
