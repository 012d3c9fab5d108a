Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan
Imports vallavan.Mat_Bang_Dam

' The plan's 3D command MBSMake3d reads what the slab naming wrote. Its class keeps WPF views, so the
' test calls what it calls.
<Collection("vallavan")>
Public Class Plan3dTests
    Inherits DrawingTests

    ' MBSMake3d: a slab's name text carries the slab outline, which reads back point by point; so
    ' does the slab outline itself, with its thickness, level and wall flag.
    <Fact>
    Public Sub Slab_name_and_outline_carry_their_points()
        Dim pts = {New Point3d(0, 0, 0), New Point3d(4000, 0, 0), New Point3d(4000, 3000, 0)}
        Dim fl As New FloorInfor With {.Name = "S.1", .Thickness = 120, .Level = 3600, .HasWall = True, .Coordinates = pts.ToList()}
        Dim txt As New DBText
        fl.SaveTo(txt)
        Assert.Equal(pts, New FloorInfor(txt).Coordinates)
        Dim cv = Mat_Bang_Dam.Curves.FromVertexs(pts)
        fl.SaveTo(cv)
        Dim back As New FloorInfor(CType(cv, Curve))
        Assert.Equal(pts, back.Coordinates)
        Assert.Equal({120.0, 3600.0}, {back.Thickness, back.Level})
        Assert.True(back.HasWall)
    End Sub
End Class
