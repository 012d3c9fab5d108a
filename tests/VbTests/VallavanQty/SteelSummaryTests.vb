Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan
Imports Xl = Microsoft.Office.Interop.Excel

' The quantities of the vallavan plug-in: the summaries of bar-mark blocks (THT_SXCAD in the drawing,
' A2E_VALLAVAN to Excel), run on the AutoCAD stand-in's drawing with the prompts answered from Host's
' answer list.
<Collection("vallavan")>
Public Class SteelSummaryTests
    Inherits DrawingTests

    ' Bar marks "TH.n", the setup template's schedule rows, carrying their diameter DK and weight TL.
    Private Shared Sub Marks(ParamArray inserts As String())
        Khoi_Tao_sxcad()
        Draw(inserts)
    End Sub

    ' THT_SXCAD sums the weights of the selected marks by diameter, in ascending order; a mark
    ' standing on another (within a fifth of its text height) is counted once.
    <Fact>
    Public Sub THT_sums_the_marks_weights_by_diameter()
        Marks("insert TH.2 0,0 DK=16 TL=10.5", "insert TH.5 1000,0 DK=16 TL=4.5", "insert TH.2 2000,0 DK=10 TL=3",
              "insert TH.2 2003,1 DK=10 TL=3")
        Dim said As New List(Of String)
        Ui.Answer("OK", said)
        Host.AddAnswers({"all", "0,-5000"})
        Call New clsThongKe().TongHopThep()

        Dim texts = Ents(Of DBText)().Where(Function(t) t.Position.Y <= -4000).ToList()
        Dim dia = texts.Where(Function(t) t.TextString.StartsWith("%%c")).OrderBy(Function(t) t.Position.X).ToList()
        Assert.Equal({"%%c10", "%%c16"}, dia.Select(Function(t) t.TextString))
        Dim weights = dia.Select(Function(d) texts.Single(Function(t) t.Position.X = d.Position.X AndAlso t.Position.Y = d.Position.Y - 100).TextString)
        Assert.Equal({"3", "15.0"}, weights)
        Assert.Equal({"Có 1 Block thống kê bị trùng và đã được loại ra khỏi kết quả!"}, said)
    End Sub
    ' THT_SXCAD's group totals: Ø36 and Ø40 bars go into the D>18 total with Ø20.
    <Fact>
    Public Sub THT_counts_bars_of_36_and_40_in_the_total_over_18()
        Marks("insert TH.2 0,0 DK=20 TL=10", "insert TH.2 1000,0 DK=36 TL=30", "insert TH.2 2000,0 DK=40 TL=40")
        Host.AddAnswers({"all", "0,-5000"})
        Call New clsThongKe().TongHopThep()
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "Tổng hợp thép D>18: 80 kg")
    End Sub
    ' A2E_VALLAVAN: the picked schedule rows (blocks whose attributes hold a bar's values) fill the
    ' window's grid from the top row down, and its Excel button writes the grid to a new workbook.
    <Fact>
    Public Sub A2E_exports_the_picked_schedule_rows_top_down()
        Draw("block ROW.BTK", "attdef SH 0,0 25 0", "attdef DK 100,0 25 0", "attdef DAI 200,0 25 0", "attdef SL1 300,0 25 0",
             "attdef SLA 400,0 25 0", "attdef DT 500,0 25 0", "attdef TL 600,0 25 0", "endblock")
        Draw("insert ROW.BTK 0,0 SH=2 DK=10 DAI=1500 SL1=4 SLA=8 DT=12 TL=7.4",
             "insert ROW.BTK 0,90 SH=1 DK=16 DAI=3000 SL1=2 SLA=4 DT=12 TL=18.96")
        Ui.OnShown(Of Xuat_bang_thong_ke_excel)(
            Sub(f)
                Host.AddAnswers({"all"})
                CType(Ctl(f, "btn_chon_BTK"), Windows.Forms.Button).PerformClick()
                CType(Ctl(f, "btn_xuat_excel"), Windows.Forms.Button).PerformClick()
                f.Close()
            End Sub)
        Call New Xuat_bang_thong_ke_excel().Xuat_bang_thong_ke_ra_excel()

        Dim ws = CType(Xl.Application.Running.ActiveWorkbook.Worksheets(1), Xl.Worksheet)
        Assert.Equal({"1", "16", "3000", "2", "4", "12", "18.96"}, Enumerable.Range(1, 7).Select(Function(c) CStr(ws.Cells(1, c).Value)))
        Assert.Equal({"2", "10", "1500", "4", "8", "12", "7.4"}, Enumerable.Range(1, 7).Select(Function(c) CStr(ws.Cells(2, c).Value)))
    End Sub

    ' EDD_SXCAD on one mark: its edit window shows the mark's values; on OK the mark's cut length
    ' (type 6: L1 + L2), total count (per member x members), total length and weight are written back.
    <Fact>
    Public Sub EDD_recomputes_the_edited_marks_length_count_and_weight()
        Khoi_Tao_sxcad()
        Draw("insert TH.6 0,0 SH=1 DK=12 L1=300 L2=2000 SL1=4 SLA=8 DAI=2300 DT=18.4 TL=16.34")
        Ui.OnShown(Of frm_edit_tk)(
            Sub(f)
                Assert.Equal("2000", Ctl(f, "txtL2").Text)
                Ctl(f, "txtL2").Text = "2700"
                Ctl(f, "txtSLCK").Text = "3"
                CType(Ctl(f, "btn_DongY"), Windows.Forms.Button).PerformClick()
            End Sub)
        Host.AddAnswers({"all"})
        Call New clsThongKe().Hieu_Chinh_Thong_Ke()

        Dim mark = Ents(Of BlockReference)().Single()
        Dim att = Atts(mark)
        Assert.Equal({"2700", "3000", "12", "36", "31.96"}, {"L2", "DAI", "SLA", "DT", "TL"}.Select(Function(t) att(t)))
    End Sub

    ' EDD_SXCAD with the diameter box emptied says the diameter is wrong and keeps the mark as it was.
    <Fact>
    Public Sub EDD_refuses_an_empty_diameter()
        Khoi_Tao_sxcad()
        Draw("insert TH.6 0,0 SH=1 DK=12 L1=300 L2=2000 SL1=4 SLA=8 DAI=2300 DT=18.4 TL=16.34")
        Dim said As New List(Of String)
        Ui.OnShown(Of frm_edit_tk)(
            Sub(f)
                Ctl(f, "txtDK").Text = ""
                Ui.Answer("OK", said)
                CType(Ctl(f, "btn_DongY"), Windows.Forms.Button).PerformClick()
                f.Close()
            End Sub)
        Host.AddAnswers({"all"})
        Call New clsThongKe().Hieu_Chinh_Thong_Ke()
        Assert.Equal({"Đường kính không đúng!"}, said)
        Assert.Equal("12", Atts(Ents(Of BlockReference)().Single())("DK"))
    End Sub
End Class
