Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The steel-section schedule (TKTH_VALLAVAN, Main_Steel) and the column base plate (VECHANCOT_ZCAD, zCAD_chan_cot) of the
' vallavan plug-in, through their forms as the commands show them; prompts are answered from Host's list.
<Collection("vallavan")>
Public Class SteelAndBasePlateTests
    Inherits DrawingTests

    ' "Tạo mới" with the form's defaults: a 200 x 890 column with 8 mm web, 10 mm flanges and 25 mm plate edges.
    <Fact>
    Public Sub VECHANCOT_draws_the_base_plate_and_the_section_at_the_picked_point()
        Draw("layer LA.BT 7")
        Host.AddAnswers({"100,200"})
        Using frm As New zCAD_chan_cot
            frm.VE_CHANCOT_ZCAD()
        End Using

        Dim pls = Ents(Of Polyline)()
        Assert.Equal(2, pls.Count)
        ' The plate: 25 + 200 + 25 wide, 890 high, from the picked point.
        Dim plate = pls.Single(Function(p) p.NumberOfVertices = 4)
        Assert.Equal(New Point2d(100, 200), plate.GetPoint2dAt(0))
        Assert.Equal(New Point2d(350, 1090), plate.GetPoint2dAt(2))
        ' The H section: flanges 200 wide and 10 thick, the web 8 thick in the middle of the plate.
        Dim section = pls.Single(Function(p) p.NumberOfVertices = 12)
        Dim xs = Enumerable.Range(0, 12).Select(Function(i) section.GetPoint2dAt(i).X).Distinct().OrderBy(Function(x) x).ToList()
        Assert.Equal({125.0, 221.0, 229.0, 325.0}, xs)
        Assert.Contains(Enumerable.Range(0, 12), Function(i) section.GetPoint2dAt(i).Y = 1080)
    End Sub

    ' Behind the licence check of "Vẽ": one U 80x8 row added as "Thêm" adds it (2 bars of 6 m a member, 3 members) drawn at the origin.
    <Fact>
    Public Sub TKTH_draws_one_schedule_row_a_profile()
        Draw("layer LA.TEXT 7", "layer LA.BT 7", "style STEXT")
        mdl_ve.pt = Point3d.Origin
        Using frm As New Main_Steel
            frm.U.Checked = True
            frm.txtChieuDaiThanh.Text = "6000"
            frm.txtSoLuongThanh.Text = "2"
            frm.txtSoLuongCauKien.Text = "3"
            frm.AddList()
            Assert.Equal(1, frm.ListView1.Items.Count)
            frm.Steel_Statistics()
        End Using

        Dim texts = Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("U 80x8", texts)
        ' 6000 mm x 2 bars x 3 members.
        Assert.Contains("36", texts)
        ' The schedule closes under its one 140-high row.
        Assert.Contains(Ents(Of Line)(), Function(l) l.StartPoint = New Point3d(0, -140, 0) AndAlso l.EndPoint = New Point3d(2760, -140, 0))
    End Sub

    ' A plate of 200 x 10 weighs 0.2 x 0.01 x 7850 = 15.7 kg a metre; one 6 m plate weighs 94.2 kg.
    <Fact>
    Public Sub TKTH_weighs_a_plate_by_its_width_and_thickness_a_metre()
        Using frm As New Main_Steel
            frm.txtSoLuongThanh.Text = "1"
            frm.txtSoLuongCauKien.Text = "1"
            frm.Cob_ThepKhac.Text = "Thép bản"
            frm.txt_RongBan.Text = "200"
            frm.txt_daiBan.Text = "6000"
            frm.txt_DayBan.Text = "10"
            Assert.Equal(15.7, Val(frm.txtTrongLuongM.Text))
            Assert.Equal(94.2, Val(frm.txtTrongLuongCK.Text))
        End Using
    End Sub

    ' Where a decimal comma is the custom (vi-VN), 7,85 kg a metre over 6,25 m weighs 49,06 kg.
    <Fact>
    Public Sub TKTH_reads_decimal_commas_back_in_the_member_weight()
        Dim old = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("vi-VN")
        Try
            Using frm As New Main_Steel
                frm.txtChieuDaiThanh.Text = "6250"
                frm.txtSoLuongThanh.Text = "1"
                frm.txtSoLuongCauKien.Text = "1"
                frm.txtTrongLuongM.Text = "7,85"
                Assert.Equal("6,25", frm.txtTongChieuDai.Text)
                Assert.Equal("49,06", frm.txtTrongLuongCK.Text)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

End Class
