Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn

' Tao_Thep.SteelInfor: a drawn bar keeps its rebar data as xdata; reading it back re-measures the
' bars whose shape the drawing gives (bend arcs removed, pieces joined, laid on the X axis).
<Collection("vallavan")>
Public Class SteelInforTests

    Private Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ' A straight bar with two hooks (TH.3) drawn at 30°: its length comes from the drawing, not from
    ' the stored DAI: 3000 drawn plus 2 × M 120 gives 3240.
    <Fact>
    Public Sub ReadFrom_remeasures_a_TH3_bar_from_its_drawn_curve()
        Host.AddDrawingLine(Db(), "pline 0,0 1299.0381,750 2598.0762,1500")
        Dim pl = Host.SpaceEntities(Db()).OfType(Of Polyline)().Last()
        Dim st As New vallavan.Tao_Thep.SteelInfor With {.CauKien = "D1", .Block = "TH.3", .SH = "5", .DK = "16", .DAI = "1", .L2 = "1", .M = "120"}
        st.SaveTo(pl)
        Dim back = vallavan.Tao_Thep.SteelInfor.ReadFrom(pl)
        Assert.Equal("5", back.SH)
        Assert.Equal("3000", back.L2)
        Assert.Equal("3240", back.DAI)
    End Sub

    ' A drawn stirrup with a hook (TH.14, the template's shape 385 x 50 with a 365 return leg): its hook M
    ' is the first leg less the height, 20, and counts twice in the cut length: 2 x 50 + 2 x 365 + 2 x 20 = 870.
    <Fact>
    Public Sub FindMatchSteel_counts_the_hook_of_a_TH14_stirrup_in_its_length()
        Dim pl As New Polyline()
        Dim pts = {New Autodesk.AutoCAD.Geometry.Point2d(0, 0), New Autodesk.AutoCAD.Geometry.Point2d(-385, 0), New Autodesk.AutoCAD.Geometry.Point2d(-385, -50),
                   New Autodesk.AutoCAD.Geometry.Point2d(-20, -50), New Autodesk.AutoCAD.Geometry.Point2d(-20, 20)}
        For i = 0 To pts.Length - 1
            pl.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        Dim st As New vallavan.Tao_Thep.SteelInfor
        vallavan.Tao_Thep.SteelInforExts.FindMatchSteel(st, pl)
        Assert.Equal("TH.14", st.Block)
        Assert.Equal("20", st.M)
        Assert.Equal("870", st.DAI)
    End Sub

    ' A bar label such as ",2%%c16" (the shop analyzer's text next to a bar) gives count 2 and diameter
    ' 16; the diameter is also the distance within which the label matches a bar.
    <Fact>
    Public Sub PointProfile_reads_count_and_diameter_from_a_bar_label()
        Dim pp As New vallavan.PR_Tool.PointProfile(New DBText With {.TextString = ",2%%c16", .Height = 100})
        Assert.Equal("16", pp.SteelInfor.DK)
        Assert.Equal(2, pp.Diameters(0).SL)
        Assert.Equal(16.0, pp.Tolerance)
    End Sub
End Class
