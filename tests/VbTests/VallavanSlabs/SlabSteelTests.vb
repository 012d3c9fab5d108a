Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' Slab reinforcement of the vallavan plug-in (area slabs): the slab bars that mdlVeSan draws and reads back by their XData
' ("CODE!Fi@spacing#count$length" on LA.TC), and the slab steel schedule of TKS1_SXCAD (myCommandsan).
<Collection("vallavan")>
Public Class SlabSteelTests
    Inherits DrawingTests

    ' Layers and text style of a set-up drawing.
    Private Shared Sub SetUpDrawing()
        Draw("style STEXT")
        For Each la In {"LA.TC", "LA.TEXT", "LA.BT", "LA.KHAC", "LA.TEXT.MC"}
            Draw("layer " & la & " 7")
        Next
    End Sub

    ' A schedule row's attribute values by tag.
    Private Shared Function Values(b As BlockReference) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each id As ObjectId In b.AttributeCollection
            Dim a = CType(id.GetObject(OpenMode.ForRead), AttributeReference)
            d(a.Tag) = a.TextString
        Next
        Return d
    End Function

    ' TKS1_SXCAD: the bars in the picked window are counted by shape and size into the schedule placed at the third point;
    ' two 10@200 bars of 3000 share one row, and the bar-support length (type 101) makes the "CT" row of Ø6.
    <Fact>
    Public Sub TKS1_schedules_the_slab_bars_in_the_window()
        SetUpDrawing()
        Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:2",
             "pline 0,500 3000,500 layer=LA.TC xdata=ZENVONIX|1000:B2!10@200#16$3000|1070:2",
             "pline 0,1000 4000,1000 layer=LA.TC xdata=ZENVONIX|1000:B3!12@150#20$4000|1070:2",
             "text 1200,0 125 GIA layer=LA.KHAC xdata=ZENVONIX|1000:30000|1070:101",
             "pline 0,9000 3000,9000 layer=LA.TC xdata=ZENVONIX|1000:B9!16@100#5$3000|1070:2")
        Host.AddAnswers({"-100,-100", "5000,2000", "0,-3000"})
        Call New myCommandsan().VTS_Danh_So_Thep_San()

        Dim rows = Ents(Of BlockReference)().Where(Function(b) b.Name = "TH.2").
            Select(Function(b) Values(b)).ToList()
        Assert.Equal(3, rows.Count)
        Assert.Contains(rows, Function(r) r("DK") = "10" AndAlso r("SLA") = "32" AndAlso r("TL") = "59.19")
        Assert.Contains(rows, Function(r) r("DK") = "12" AndAlso r("SLA") = "20")
        Assert.Contains(rows, Function(r) r("SH") = "CT" AndAlso r("DK") = "6" AndAlso r("DAI") = "30000")
        Assert.Contains(Ents(Of BlockReference)(), Function(b) b.Name = "TIEUDE.BTKD" AndAlso b.Position = New Point3d(0, -3000, 0))
    End Sub

    ' vethepsan_sxcad, bar type 1 (bottom bar with hooks): a bar across P1-P2 and its spread P3-P4, with the work log's
    ' diameter and spacing. The command itself holds the palette's WPF hub, which does not load under Mono.
    <Fact>
    Public Sub Vethepsan_draws_a_bottom_bar_with_its_spread()
        SetUpDrawing()
        SYS_Work_Log.B_FI = 10 : SYS_Work_Log.C_A = 200 : SYS_Work_Log.G_PHUONG = 1
        SYS_Draw_Scale_SAN_SAN = 50
        Dim id = DRAW_Thep_Duoi_Moc(New Point3d(0, 0, 0), New Point3d(4000, 0, 0), New Point3d(2000, -1000, 0), New Point3d(2000, 1000, 0), "S1")

        Assert.False(id.IsNull)
        For Each e In Host.SpaceEntities(Db())
            Console.WriteLine(e.GetType().Name & " " & e.Layer & " " & If(TypeOf e Is DBText, CType(e, DBText).TextString, ""))
        Next
    End Sub

End Class
