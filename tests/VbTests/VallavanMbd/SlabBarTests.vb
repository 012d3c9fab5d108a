Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

' Slab bars placed at a picked point (ThepLop's "chèn tại điểm", InsertAtPoints): the bar runs across
' the slab outline through the point, is broken around the slab's holes, and pieces of 700 or less
' are dropped.
<Collection("vallavan")>
Public Class SlabBarTests

    Friend Shared Function Rect(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Polyline
        Dim pl As New Polyline()
        For Each p In {New Point2d(x1, y1), New Point2d(x2, y1), New Point2d(x2, y2), New Point2d(x1, y2)}
            pl.AddVertexAt(pl.NumberOfVertices, p, 0, 0, 0)
        Next
        pl.Closed = True
        Return pl
    End Function

    <Fact>
    Public Sub A_bar_through_the_point_crosses_the_slab_and_is_broken_around_its_holes()
        Dim plan As New Plan With {.Boundary50 = Rect(0, 0, 6000, 4000)}
        plan.Holes.Add(Rect(2000, 1500, 3000, 2500))
        plan.Holes.Add(Rect(4000, 3000, 5000, 3500))
        Dim seg = Function(c As Curve) String.Format("{0:0},{1:0} {2:0},{3:0}", c.StartPoint.X, c.StartPoint.Y, c.EndPoint.X, c.EndPoint.Y)
        Assert.Equal({"2500,4000 2500,2500", "2500,1500 2500,0"}, plan.GetCrossingLines(New Point3d(2500, 100, 0), True).Select(seg).ToArray())
        ' Along x = 4500 the piece above the second hole is 500 long and left out.
        Assert.Equal({"4500,3000 4500,0"}, plan.GetCrossingLines(New Point3d(4500, 100, 0), True).Select(seg).ToArray())
        Assert.Equal({"0,1000 6000,1000"}, plan.GetCrossingLines(New Point3d(100, 1000, 0), False).Select(seg).ToArray())
    End Sub

    ' RaiThepPline's clip of a bar against the slab's holes: a bar lying wholly inside a hole (a beam
    ' zone across the slab) crosses no hole edge and gives no piece; one clear of the holes is kept whole.
    <Fact>
    Public Sub A_bar_wholly_inside_a_hole_gives_no_piece()
        Dim clip = GetType(Plan).Assembly.GetType("vallavan.Mat_Bang_Dam.RaiThepSanMdl").GetMethod("ClipBarAgainstHoles", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim holes As New List(Of Curve) From {Rect(-100, 400, 6100, 600)}
        Assert.Empty(CType(clip.Invoke(Nothing, {New Point3d(0, 500, 0), New Point3d(6000, 500, 0), holes, 25.0}), IList))
        Assert.Single(CType(clip.Invoke(Nothing, {New Point3d(0, 1000, 0), New Point3d(6000, 1000, 0), holes, 25.0}), IList))
    End Sub

End Class
