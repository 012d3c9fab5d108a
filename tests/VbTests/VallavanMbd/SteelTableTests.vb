Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn

' CATTHEP_VALLAVAN (behind its licence check) reads the rebar schedule drawn as blocks with
' Mat_Bang_Dam.DocBangTongHopThep.DocBangTHs before it cuts the bars.
<Collection("vallavan")>
Public Class SteelTableTests

    Private Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ' Each bar row ("th.*" block) joins the member heading ("b.bangdauck") whose height holds it,
    ' top row first; a row under no heading goes to the group "Không ten".
    <Fact>
    Public Sub DocBangTHs_groups_bar_rows_under_their_member_heading()
        For Each l In {"block b.bangdauck", "line 0,0 1000,0", "line 0,500 1000,500", "attdef TENCK 10,10 2.5 X", "endblock",
                       "block th.1", "line 0,0 100,0", "line 0,20 100,20", "attdef SH 0,5 2.5 X", "attdef DK 20,5 2.5 X", "attdef DAI 40,5 2.5 X", "attdef SLA 60,5 2.5 X", "endblock",
                       "insert b.bangdauck 900000,900000 TENCK=D1",
                       "insert th.1 900100,900200 SH=2 DK=12 DAI=3000 SLA=4",
                       "insert th.1 900100,900300 SH=1 DK=16 DAI=6500 SLA=2",
                       "insert th.1 900100,901000 SH=3 DK=10 DAI=1200 SLA=8"}
            Host.AddDrawingLine(Db(), l)
        Next
        Host.AddAnswers({"window 899000,899000 910000,910000"})
        Dim cks = vallavan.Mat_Bang_Dam.DocBangTongHopThep.DocBangTHs(vallavan.Mat_Bang_Dam.EDs.ED(), "")
        Assert.Equal({"D1", "Không ten"}, cks.Select(Function(c) c.TenCK).ToArray())
        Assert.Equal({"1", "2"}, cks(0).Steels.Select(Function(s) s.SH).ToArray())
        Assert.Equal({"16", "12"}, cks(0).Steels.Select(Function(s) s.DK).ToArray())
        Assert.Equal("6500", cks(0).Steels(0).ChieuDai)
        Assert.Equal({"3"}, cks(1).Steels.Select(Function(s) s.SH).ToArray())
    End Sub

    ' Cancelling the selection gives Nothing (CATTHEP then stops), not an empty list.
    <Fact>
    Public Sub DocBangTHs_returns_Nothing_when_the_selection_is_cancelled()
        Host.AddAnswers({"cancel"})
        Assert.Null(vallavan.Mat_Bang_Dam.DocBangTongHopThep.DocBangTHs(vallavan.Mat_Bang_Dam.EDs.ED(), ""))
    End Sub
End Class
