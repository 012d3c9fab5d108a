Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan
Imports vallavan.BE_NUOC_3D

' The water-tank grid the 3D tank window (VBN_VALLAVAN) builds its walls from, and the
' stair quantities read back from a stair outline's extended data.
<Collection("vallavan")>
Public Class TanksTests

    Private Shared Function Grid(xs As String(), ys As Double()) As TankGridSystem
        Dim g As New TankGridSystem
        For Each n In xs
            g.AxesX.Add(New WallAxis With {.Id = n, .Name = n, .Spacing = 4000})
        Next
        For i = 0 To ys.Length - 1
            g.AxesY.Add(New WallAxis With {.Id = (i + 1).ToString(), .Name = (i + 1).ToString(), .Spacing = ys(i)})
        Next
        g.RecalcCoordinates(g.AxesX)
        g.RecalcCoordinates(g.AxesY)
        Return g
    End Function

    ' A four-point outline carrying the given sizes as extended data of app, as the drawing commands store them.
    Private Shared Function Outline(app As String, vals As Double()) As Polyline
        Dim pl As New Polyline()
        For i = 0 To 3
            pl.AddVertexAt(i, New Point2d(i * 1000, 0), 0, 0, 0)
        Next
        Dim rb As New ResultBuffer(New TypedValue(1001, app))
        For Each v In vals
            rb.Add(New TypedValue(1040, v))
        Next
        pl.XData = rb
        Return pl
    End Function

    <Fact>
    Public Sub Wall_on_an_axis_splits_at_a_deleted_panel()
        Dim g = Grid({"A"}, {0, 3000, 2500, 2000})
        Dim whole = g.GetWallSegments("X", "A")
        Assert.Single(whole)
        Assert.Equal(7500.0, whole(0).Length)
        Assert.Equal({"WX_A_1_2", "WX_A_2_3", "WX_A_3_4"}, whole(0).PanelIds.ToArray())

        g.DeletedMeshIds.Add("WX_A_2_3")
        Dim segs = g.GetWallSegments("X", "A")
        Assert.Equal(2, segs.Count)
        Assert.Equal({"1", "2"}, {segs(0).StartId, segs(0).EndId})
        Assert.Equal({"3", "4"}, {segs(1).StartId, segs(1).EndId})
        Assert.Equal(2000.0, segs(1).Length)
        Assert.Equal(2, segs(1).SegIndex)
        Assert.Equal(2, segs(1).TotalSegCount)
        ' A panel in the deleted span belongs to no segment; one after it to the second.
        Assert.Null(g.FindSegmentForPanel("X", "A", "2", "3"))
        Assert.Equal(segs(1).StartId, g.FindSegmentForPanel("X", "A", "3", "4").StartId)
        ' With one perpendicular axis there is no span.
        Assert.Empty(g.GetWallSegments("Y", "1"))
    End Sub

    <Fact>
    Public Sub Next_axis_names_skip_taken_names()
        Dim g = Grid({}, {})
        For i = 0 To 25
            g.AxesX.Add(New WallAxis With {.Id = Chr(65 + i), .Name = Chr(65 + i)})
        Next
        Assert.Equal("AA", g.NextAxisXName())
        g.AxesY.Add(New WallAxis With {.Id = "2", .Name = "2"})
        Assert.Equal("3", g.NextAxisYName())
    End Sub

    <Fact>
    Public Sub Stair_outline_data_gives_its_quantities()
        Dim pl = Outline("THANG_BO", {3000.0, 3000.0, 1200.0, 1200.0, 100.0, 1200.0, 4000.0, 4000.0, 0.0, 120.0, 50.0})
        Dim t = New ThangInfo(pl).ToThang_bo()
        ' Sizes in mm, quantities in m: flights measured along the incline, 5*1.2 + 5*1.2 + (1.2+0.1+1.2)*1.2.
        Assert.Equal(15D, Math.Round(t.VK1, 6))
        Assert.Equal(1.8D, Math.Round(t.BT1, 6))

        ' Data too short leaves every size 0.
        pl.XData = New ResultBuffer(New TypedValue(1001, "THANG_BO"), New TypedValue(1040, 3000.0))
        Dim s = New ThangInfo(pl)
        Assert.Equal(0.0, s.L2)
        Assert.Equal(0.0, s.Hb)
    End Sub
    <Fact>
    Public Sub Septic_tank_outline_data_gives_its_quantities()
        ' L1, L2, B, H1..H4 in mm, tank type 2 (two chambers), steel 80 kg.
        Dim b = New BePhotInfor(Outline("BE_PHOT", {2000.0, 1500.0, 220.0, 1500.0, 100.0, 150.0, 100.0, 2.0, 80.0})).ToBe_Phot()
        ' Walls of a two-chamber tank: (2*((2-0.22)+(1.5-0.22)) + (1.5-0.44)) * 1.5 * 0.22.
        Assert.Equal(2.3694, Math.Round(CDbl(b.xay), 6))
        Assert.Equal(0.45, Math.Round(CDbl(b.bt_day), 6))
        ' The lean-concrete pad is widened by H4 on each side: 2.2 * 1.7 * 0.1.
        Assert.Equal(0.374, Math.Round(CDbl(b.bt_lot), 6))
    End Sub

    ' The default tank type 4 is plastered on the walls its masonry counts, both faces:
    ' 2*((2-0.22)+(1.5-0.22)+(1.5-0.44)) * 1.5 * 2.
    <Fact>
    Public Sub Septic_tank_plaster_takes_the_walls_of_its_masonry()
        Dim b = New BePhotInfor(Outline("BE_PHOT", {2000.0, 1500.0, 220.0, 1500.0, 100.0, 150.0, 100.0, 4.0, 80.0})).ToBe_Phot()
        Assert.Equal(24.72, Math.Round(CDbl(b.trat), 6))
    End Sub

    ' The septic tank window (VBP_VALLAVAN): with one-layer steel chosen, picking two compartments
    ' shows that tank and sets its code, 6, as with two-layer steel.
    <Fact>
    Public Sub Septic_tank_window_follows_the_compartments_with_one_layer_steel()
        Using f As New Main_be
            f.RDO_co_thep_1_lop.Checked = True
            f.RDO_be_2_ngan.Checked = True
            Assert.Equal(6D, f.LOAI_BE)
        End Using
    End Sub
End Class
