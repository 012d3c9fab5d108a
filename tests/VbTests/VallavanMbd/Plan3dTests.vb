Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan
Imports vallavan.Mat_Bang_Dam

' The plan's 3D commands MBSMake3d and MBCMake3d read what the plan wrote. Their class keeps WPF views, so the
' tests call what they call.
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

    ' MBCMake3d: DrawMBC3d reads the palette's height box, which Mono cannot load, so the test gives
    ' NewSolid3d the section (GetSection) and path DrawMBC3d gives it: the outline's centroid up by the
    ' column's height. The 300 x 400 column at 1000,2000, 3000 high, becomes the box 1000,2000,0 -
    ' 1300,2400,3000 on LA.BT, tagged as a column solid, with the take-off's data b|h|height|round|area
    ' (300 x 400 = 120000).
    <Fact>
    Public Sub MBCMake3d_sweeps_the_column_outline_up_its_height()
        Draw("pline 1000,2000 1300,2000 1300,2400 1000,2400 closed")
        Dim cl As New ColumnInfor With {.Name = "C1", .B = 300, .H = 400, .Height = 3000, .Curve = Ents(Of Polyline)().Single()}
        cl.ObjectId = cl.Curve.ObjectId
        Dim sect = MBCve3D.GetSection(cl)
        Dim pc = create3D.Centroid(sect)
        Using tr = Db().TransactionManager.StartTransaction()
            MBCve3D.NewSolid3d(New Line(pc, pc + New Vector3d(0, 0, cl.Height)), cl, sect, tr, CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord))
            tr.Commit()
        End Using
        Dim s = Ents(Of Solid3d)().Single()
        Assert.Equal({1000.0, 2000, 0, 1300, 2400, 3000}, {s.GeometricExtents.MinPoint.X, s.GeometricExtents.MinPoint.Y, s.GeometricExtents.MinPoint.Z,
                     s.GeometricExtents.MaxPoint.X, s.GeometricExtents.MaxPoint.Y, s.GeometricExtents.MaxPoint.Z}.Select(Function(v) Math.Round(v, 6)))
        Assert.Equal(mdl_setup_sxcad.LA_BT(), s.Layer)
        Assert.NotNull(s.GetXDataForApplication(ColumnInfor.SOLID))
        Assert.Equal("300|400|3000|0|120000", QtoXdataConsts.ReadQtoXdata(s).RawData)
    End Sub
End Class
