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
        ' The schedule's blocks of the setup template; the member heading stands as high as its rows (scaled, as the
        ' stand-in does not stretch it by its Height).
        vallavan.mdl_setup_sxcad.Khoi_Tao_sxcad()
        For Each l In {"insert B.BangDauCK 900000,900500 scale=5 TENCK=D1",
                       "insert TH.1 900100,900200 SH=2 DK=12 DAI=3000 SLA=4",
                       "insert TH.1 900100,900300 SH=1 DK=16 DAI=6500 SLA=2",
                       "insert TH.1 900100,901000 SH=3 DK=10 DAI=1200 SLA=8"}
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
