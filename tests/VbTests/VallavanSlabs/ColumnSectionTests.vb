Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' Column sections of the vallavan plug-in: the palette CotMatCatWPF (GCH_SXCAD's window) is WPF and does not run
' here, so its "Vẽ" is followed through the method it calls, VeCotMatCat.bwn, with the CotMatCat it fills from its boxes.
<Collection("vallavan")>
Public Class ColumnSectionTests
    Inherits DrawingTests

    ' The palette's defaults for a square column C1 (2 off): 400 x 300, 4 x 3 bars of Ø20, stirrups Ø10 a 150.
    <Fact>
    Public Sub The_square_section_gets_its_bars_stirrup_and_labels()
        Draw("style STEXT")
        Dim c As New CotMatCat With {.TenCK = "C1", .SoLuongCK = 2, .H = 3900, .Cx = 400, .Cy = 300, .NorlazoVeThep = 25,
            .SLCx = 4, .SLCy = 3, .DK = 20, .DKBS = 18, .DKDai = 10, .ADai = 150, .MocThep = 40, .Lnoi = 30, .Tylebanve = 30,
            .cCotVuong = True}
        Host.AddAnswers({"0,0"})
        VeCotMatCat.bwn(c)

        ' 4 bars along each Cx side and 3 along each Cy side, corners shared: 10 bars.
        Assert.Equal(10, Ents(Of BlockReference)().Where(Function(b) b.Name = "BLOCK.TC").Count())
        Assert.Contains(Ents(Of Polyline)(), Function(p) p.Layer = "LA.BT" AndAlso Math.Abs(p.Area - 400 * 300) < 1)
        Dim texts = Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("10%%c20", texts)
        Assert.Contains("%%c10a150", texts)
        Assert.Contains(texts, Function(t) t.Contains("C1(SL:2)"))
    End Sub

End Class
