Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan
Imports vallavan.Mat_Bang_Dam

' GARNOVO_RUN_VALLAVAN / RESETBTK (Mat_Bang_Dam.MyCommands, whose WPF fields keep the class from loading under Mono):
' the schedule rows another program drew are read through the lookup table btk shipped in the plug-in's resources,
' which RESETBTK writes to Data\btk.txt and GARNOVO loads with InitDics.
<Collection("vallavan")>
Public Class GarnovoTests
    Inherits DrawingTests

    ' A "dang02" row (mark, hook, length, diameter, cut length, -, count a member, total, metres, kg, left to right)
    ' becomes the hooked bar TH.3 of the setup template, its values placed by column.
    <Fact>
    Public Sub GARNOVO_reads_a_foreign_schedule_row_as_the_bar_shape_btk_names()
        File.Delete(CStr(cmdReadSTables.assemblypath))
        cmdReadSTables.InitDics()
        Assert.Equal("TH.3", cmdReadSTables.dics("dang02"))
        Khoi_Tao_sxcad()
        Draw({"block dang02"}.Concat(Enumerable.Range(0, 10).Select(Function(i) "attdef A" & i & " " & (i * 100) & ",0 25")).Concat({"endblock",
             "insert dang02 0,0 A0=5 A1=60 A2=1200 A3=10 A4=1320 A6=4 A7=8 A8=10.56 A9=6.51"}).ToArray())
        Dim bar = cmdReadSTables.GetSteelFormOther(Ents(Of BlockReference)().Single(), "D1")
        Assert.Equal({"TH.3", "5", "60", "1200", "10", "1320", "4", "8"}, {bar.Block, bar.SH, bar.M, bar.L2, bar.DK, bar.DAI, bar.SL1, bar.SLA})
    End Sub
End Class
