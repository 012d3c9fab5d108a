Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan
Imports vallavan.BE_NUOC_3D

' The 3D water tank window's "Xuất khối lượng" (KL_Main_Be3D.TinhVaHienThi after its
' licence check) shows a WPF window, so the tests run the table it shows (TinhKhoiLuong) on the
' tank model the window holds. Rows are found by the norm items of the frame's take-off: walls as
' columns (57 formwork, 58 concrete, 59 steel), base as footings (21, 23, 22), lid as slabs (67, 68, 69).
<Collection("vallavan")>
Public Class Tank3dQuantityTests
    Inherits DrawingTests

    ' The window's default tank: axes A, B 4000 apart and 1, 2 3000 apart, walls 200, 3000 high,
    ' base 200, lid 120.
    Private Shared Function Tank() As TankGridSystem
        Dim g As New TankGridSystem
        g.AxesX.Add(New WallAxis With {.Id = "A", .Name = "A"})
        g.AxesX.Add(New WallAxis With {.Id = "B", .Name = "B", .Spacing = 4000})
        g.AxesY.Add(New WallAxis With {.Id = "1", .Name = "1"})
        g.AxesY.Add(New WallAxis With {.Id = "2", .Name = "2", .Spacing = 3000})
        g.RecalcCoordinates(g.AxesX)
        g.RecalcCoordinates(g.AxesY)
        Return g
    End Function

    ' The quantity of the item at index idx, or Nothing when the table has no row for it.
    Private Shared Function KL(rows As List(Of List(Of String)), idx As Integer) As Double?
        Dim ma = DuToan.TaiFileDinhMuc.TaiFile(Nothing)(idx).MaHieu
        Dim r = rows.FirstOrDefault(Function(x) x(0) <> "" AndAlso x(1) = ma)
        If r Is Nothing Then Return Nothing
        Return CDbl(r(4))
    End Function

    ' Walls 2 x 3.2 (A, B run through to the outer faces) + 2 x 3.8 (1, 2 stop at them), 0.2 thick,
    ' 3 - 0.2 - 0.12 clear: 2.8 x 2.68 m3. Base 4.2 x 3.2 x 0.2; lid formwork its edges plus its
    ' underside less the walls: 14.8 x 0.12 + 13.44 - 2.8. The designed wall's bars are billed, and
    ' the section built to count them leaves nothing in the drawing.
    <Fact>
    Public Sub Tank_quantities_bill_walls_base_and_lid()
        Dim g = Tank()
        g.WallDesigns("X_A_1_2") = New WallDesignData With {.AxisId = "A", .AxisDir = "X", .SegStartId = "1", .SegEndId = "2",
            .Ten_V = "V1", .L_V = 3000, .B_THANH_V = 200, .CDD_V = 3000, .H_DAY_V = 200, .H_NAP_V = 120, .IsDesigned = True}
        Dim rows = KL_Main_Be3D.TinhKhoiLuong(g)
        Assert.Equal(7.5, KL(rows, 58))
        Assert.Equal(2.69, KL(rows, 23))
        Assert.Equal(12.42, KL(rows, 67))
        Assert.Contains(rows, Function(r) r(2) = "V1: (3.2×2.68)×0.2 = 1.72")
        Assert.True(KL(rows, 59) > 0)
        Assert.True(KL(rows, 22) > 0)
        Assert.Empty(Ents(Of Entity)())
    End Sub

    ' A brick wall (wall 1) is no concrete but still carries the lid; a 600 x 600 lid opening comes
    ' off the lid's concrete: (13.44 - 0.36) x 0.12.
    <Fact>
    Public Sub Brick_walls_and_lid_openings_come_off_the_concrete()
        Dim g = Tank()
        g.WallDesigns("Y_1_A_B") = New WallDesignData With {.AxisId = "1", .AxisDir = "Y", .SegStartId = "A", .SegEndId = "B",
            .VatLieu = "Gạch", .B_THANH_V = 200, .CDD_V = 3000, .H_DAY_V = 200, .H_NAP_V = 120}
        g.LidOpenings.Add(New SlabOpeningData With {.X = 1000, .Y = 1000})
        Dim rows = KL_Main_Be3D.TinhKhoiLuong(g)
        Assert.Equal(Math.Round(2.04 * 2.68, 2), KL(rows, 58))
        Assert.Equal(Math.Round(13.08 * 0.12, 2), KL(rows, 68))
        Assert.Equal(Math.Round(14.8 * 0.12 + 13.08 - 2.8, 2), KL(rows, 67))
    End Sub

    ' An open tank has no lid rows and its walls stand from the base to the top (2.8). With bay B-C
    ' left out (its base panel and its walls C, 1 and 2), the base ends at wall B's outer face:
    ' 4.2 x 3.2, edges 2 x (4.2 + 3.2).
    <Fact>
    Public Sub Open_tank_with_a_panel_left_out()
        Dim g = Tank()
        g.AxesX.Add(New WallAxis With {.Id = "C", .Name = "C", .Spacing = 4000})
        g.RecalcCoordinates(g.AxesX)
        g.HasLid = False
        g.SlabBePanels.GenerateFromGrid(g.AxesX, g.AxesY, 200, 120, False)
        g.SlabBePanels.Panels.Single(Function(p) p.Id = "BASE_B_C_1_2").IsActive = False
        g.DeletedMeshIds.AddRange({"WX_C_1_2", "WY_1_B_C", "WY_2_B_C"})
        Dim rows = KL_Main_Be3D.TinhKhoiLuong(g)
        Assert.Null(KL(rows, 68))
        Assert.Equal(Math.Round(4.2 * 3.2 * 0.2, 2), KL(rows, 23))
        Assert.Equal(Math.Round(14.8 * 0.2, 2), KL(rows, 21))
        Assert.Equal(Math.Round(2.8 * 2.8, 2), KL(rows, 58))
    End Sub
End Class
