Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn

' Mat_Bang_Dam.DrawGrids2: the plan's grid axes, drawn from axis positions measured from a base point.
<Collection("vallavan")>
Public Class GridTests
    Inherits DrawingTests

    ' Two axes each way: lettered A, B along Y and numbered 1, 2 along X, each line overshooting the
    ' extents by 700 and tagged with its label. The drawing holds the axis and dimension layers and the
    ' dimension style, as the plan's readers leave it (else AddDim_MB shows a box).
    <Fact>
    Public Sub Drawwing_Axis_draws_labelled_axes_at_the_given_positions()
        Draw("layer " & vallavan.mdl_setup_sxcad.LA_TRUC(), "layer " & vallavan.mdl_setup_sxcad.LA_DIM(), "layer " & vallavan.mdl_setup_sxcad.LA_TEXT())
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ds = CType(tr.GetObject(Db().DimStyleTableId, OpenMode.ForWrite), DimStyleTable)
            Dim r As New DimStyleTableRecord With {.Name = vallavan.mdl_setup_sxcad.SYS_DIMSTYLE_SXC & vallavan.mdl_setup_sxcad.text_hight_luoi_truc_mb()}
            ds.Add(r)
            tr.AddNewlyCreatedDBObject(r, True)
            tr.Commit()
        End Using
        vallavan.Mat_Bang_Dam.DrawGrids2.Drawwing_Axis(New Point3d(1000, 2000, 0), New List(Of Double) From {0, 6000}, New List(Of Double) From {0, 4000})
        Dim axes = Ents(Of Line)().Where(Function(l) l.GetXDataForApplication("vallaVan.MBKC.Grid") IsNot Nothing).
            ToDictionary(Function(l) CStr(l.GetXDataForApplication("vallaVan.MBKC.Grid").AsArray()(1).Value))
        Assert.Equal({"1", "2", "A", "B"}, axes.Keys.OrderBy(Function(k) k).ToArray())
        Assert.Equal(New Point3d(300, 6000, 0), axes("B").StartPoint)
        Assert.Equal(New Point3d(7700, 6000, 0), axes("B").EndPoint)
        Assert.Equal(New Point3d(7000, 1300, 0), axes("2").StartPoint)
        Assert.Contains(Ents(Of RotatedDimension)(), Function(d) d.XLine1Point = New Point3d(1000, 1000, 0) AndAlso d.XLine2Point = New Point3d(7000, 1000, 0))
    End Sub

End Class
