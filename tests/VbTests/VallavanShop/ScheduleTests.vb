Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn

' BTK_VALLAVAN (Thong_ke_thep): the steel schedule's table block is placed where the user picks.
<Collection("vallavan")>
Public Class ScheduleTests
    Inherits DrawingTests

    <Fact>
    Public Sub BTK_places_the_schedule_block_at_the_picked_point()
        Host.AddAnswers({"100,200"})
        Call New vallavan.Thong_ke_thep().CHENBANGTHONGKE()
        Dim br = Ents(Of BlockReference)().Single()
        Assert.Equal("BANG_THONG_KE_THEP_MAU", br.Name)
        Assert.Equal(New Point3d(100, 200, 0), br.Position)
    End Sub

    ' TKTHEP_SXCAD: a bar added to member 1 (count 3) counts 4 × 3, though 5 is typed already for the
    ' next member.
    <Fact>
    Public Sub TKTHEP_counts_a_bar_by_its_members_count()
        Dim sla As String = Nothing
        Ui.OnShown(Of vallavan.TaoThepFrm)(
            Sub(f)
                Dim count = Ui.Ctl(f, "SoluongCK"), sl1 = Ui.Ctl(f, "SL1"), addThep = Ui.Ctl(f, "bAddThep")
                count.Text = "3"
                CType(Ui.Ctl(f, "bAddCK"), Windows.Forms.Button).PerformClick()
                count.Text = "5"
                sl1.Text = "4"
                CType(addThep, Windows.Forms.Button).PerformClick()
                sla = f.CauKien.ChiTietThep.Steel.SLA
                f.Close()
            End Sub)
        Call New vallavan.TaoThepFrm().ShowDialog()  ' as TKTHEP_SXCAD shows it (its command class holds a WPF field)
        Assert.Equal("12", sla)
    End Sub

    ' TKTHEP_SXCAD's "read the schedule" lists the members it reads (here 10 drawn above 2) in natural order.
    <Fact>
    Public Sub TKTHEP_lists_read_members_in_natural_order()
        Def("B.BangDauCK", "line 0,0 1000,100", "attdef TenCK 10,10 25 ""x""", "attdef SoluongCK 500,10 25 ""1""")
        Def("TH.1", "line 0,0 500,0", "attdef SH 0,10 25 ""1""", "attdef DAI 100,10 25 ""500""")
        Draw("insert B.BangDauCK 0,0 TenCK=10 SoluongCK=1", "insert TH.1 1200,50 SH=1",
             "insert B.BangDauCK 0,-500 TenCK=2 SoluongCK=1", "insert TH.1 1200,-450 SH=1")
        Host.AddAnswers({"all"})
        Dim names As List(Of String) = Nothing
        Ui.OnShown(Of vallavan.TaoThepFrm)(
            Sub(f)
                Ui.Click(Ui.Ctl(f, "bReadTable"))
                Dim cks = CType(GetType(vallavan.TaoThepFrm).GetField("CauKiens", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), List(Of vallavan.ucChiTietCaukien))
                names = cks.Select(Function(c) c.TenCK.Text).ToList()
                f.Close()
            End Sub)
        Call New vallavan.TaoThepFrm().ShowDialog()
        Assert.Equal({"2", "10"}, names)
    End Sub

End Class
