Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' XTL1_VALLAVAN (Xuat_Tien_luong_main): a structure kind and an output are picked, then "Thực hiện"
' reads the selected line's XData and writes the take-off to AutoCAD, Excel or a text file.
<Collection("vallavan")>
Public Class XtlTests
    Inherits DrawingTests

    Const MONG_BANG As String = "line 0,0 1000,0 xdata=MONG_BANG_TL|1000:1000^500^500^200^300^400^1500^200^300^2^400^300^500^250^300^45.6^12.5"

    ' Picks the kind and the output and clicks "Thực hiện", as the user does (the form is not shown).
    Private Shared Sub Run(kind As Func(Of Xuat_Tien_luong_main, Windows.Forms.RadioButton),
                           output As Func(Of Xuat_Tien_luong_main, Windows.Forms.RadioButton))
        Using f As New Xuat_Tien_luong_main()
            kind(f).Checked = True
            output(f).Checked = True
            Ui.Click(f.btn_thuc_hien)
        End Using
    End Sub

    ' Writes the selected lines' take-off of the kind to a text file of the name in the temporary folder; its path.
    Private Shared Function ToTextFile(kind As Func(Of Xuat_Tien_luong_main, Windows.Forms.RadioButton), name As String) As String
        Dim file = Path.Combine(Path.GetTempPath(), name)
        IO.File.Delete(file)
        Host.StartDialogDriver()
        Host.AddAnswers({"all", "file " & file})
        Run(kind, Function(f) f.Xuat_txt)
        Return file
    End Function

    Private Shared Function Texts() As List(Of DBText)
        Return Ents(Of DBText)()
    End Function

    ' Strip footing to AutoCAD, on the footing the strip footing window draws (10.3 m long, 1.4 wide,
    ' its beam 0.3 x 0.2 over 9.44 m, three necks 0.3 x 0.44 x 1): the table's top-left corner is the
    ' picked point; each item holds its formula, each group the total of all its items (formwork with the
    ' lean concrete's, concrete with the beam's), and the steel row the mass of the footing's steel table.
    <Fact>
    Public Sub Strip_footing_table_is_drawn_at_the_picked_point()
        FootingWindowsTests.DrawStripFooting()
        Dim before = Host.SpaceEntities(Db()).Count()
        Host.AddAnswers({"all", "50000,5000"})
        Run(Function(f) f.rdo_mong_bang, Function(f) f.Xuat_autocad)

        Dim drawn = Host.SpaceEntities(Db()).Skip(before).ToList()
        Dim t = drawn.OfType(Of DBText)().Select(Function(x) x.TextString).ToList()
        Assert.Equal("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG BĂNG", t(0))
        Assert.Contains("(0.7+0+0.7)*10.3*0.1 = 1.442", t)
        Assert.Contains("3*2*(0.3+0.44)*1 = 4.44", t)
        Assert.Equal("16.526", t(t.IndexOf("2. Ván khuôn móng băng (m2)") + 1))
        Assert.Equal("6.684", t(t.IndexOf("4. Bê tông móng băng đá 1x2 mác ...# (m3)") + 1))
        Assert.Equal(2, t.Where(Function(x) x = "448.52").Count())
        Dim grid = drawn.OfType(Of Line)().Where(Function(l) l.Layer = "LA.BT").ToList()
        Assert.Equal(50000, grid.Min(Function(l) Math.Min(l.StartPoint.X, l.EndPoint.X)))
        Assert.Equal(5000, grid.Max(Function(l) Math.Max(l.StartPoint.Y, l.EndPoint.Y)))
        Assert.Equal(5000 - 15 * 500, grid.Min(Function(l) Math.Min(l.StartPoint.Y, l.EndPoint.Y)))
    End Sub

    ' Structural plan to AutoCAD: only MAT_BANG_KET_CAU data feeds it (a footing line after it is
    ' not read); the formwork and the concrete of column, beam and slab each hold their formula, and
    ' each group the total of its three.
    <Fact>
    Public Sub Structural_plan_table_reads_the_plan_line()
        Draw("line 0,0 1000,0 xdata=MAT_BANG_KET_CAU|1000:2^24300^12000^120^4^24300^220^400^5^12000^220^380^20^3600^220^220",
             "line 0,500 1000,500 xdata=MONG_DON|1000:1^2^3^4^5^6^7^8^9^10^11^12^13^14^15^16")
        Host.AddAnswers({"all", "0,0"})
        Run(Function(f) f.rdo_cot_dam_san, Function(f) f.Xuat_autocad)

        Dim t = Texts().Select(Function(x) x.TextString).ToList()
        Assert.Equal("BẢNG TIÊN LƯỢNG DỰ TOÁN CỘT, DẦM, SÀN", t(0))
        Assert.Equal("10*3.6*2*(0.22+0.22)-2*0.12*2*(0.22+0.22) = 31.469", t(t.IndexOf("- Ván khuôn cột") + 1))
        Assert.Equal("712.861", t(t.IndexOf("1. Ván khuôn cột, dầm, sàn (m2)") + 1))
        Assert.Equal("2*24.3*12*0.12 = 69.984", t(t.IndexOf("- Bê tông sàn") + 1))
        Assert.Equal("98.362", t(t.IndexOf("2. Bê tông cột, dầm, sàn đá 1x2 mác ...# (m3)") + 1))
        Assert.Equal(20, t.Count)
    End Sub

    ' Single footing to Excel: formulas in column B and totals in column D of the TL_MD copy.
    <Fact>
    Public Sub Single_footing_take_off_is_written_to_excel()
        Draw("line 0,0 1000,0 xdata=MONG_DON|1000:100^1000^1200^300^500^400^500^600^85.2")
        Dim file = Path.Combine(Path.GetTempPath(), "xtl_md.xls")
        IO.File.Delete(file)   ' an existing file makes the save dialog ask to replace it
        Host.StartDialogDriver()
        Host.AddAnswers({"all", "file " & file})
        Run(Function(f) f.rdo_mong_don, Function(f) f.Xuat_excel)

        Using wb As New ClosedXML.Excel.XLWorkbook(IO.File.OpenRead(file))
            Dim ws = wb.Worksheet(1)
            Assert.Equal("1.2*1.4*0.1 = 0.168", ws.Cell("B6").GetString())
            Assert.Equal(0.168, ws.Cell("D5").GetDouble(), 6)
            Assert.Equal(0.868, ws.Cell("D14").GetDouble(), 6)
            Assert.Equal(85.2, ws.Cell("D22").GetDouble(), 6)
        End Using
    End Sub

    ' Strip footing to a text file: one line a row, the title first.
    <Fact>
    Public Sub Strip_footing_take_off_is_written_to_a_text_file()
        Draw(MONG_BANG)
        Dim lines = IO.File.ReadAllLines(ToTextFile(Function(f) f.rdo_mong_bang, "xtl_mb.txt"))
        Assert.Equal("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG BĂNG", lines(0))
        Assert.Equal("(0.5+1+0.5)*0.2*0.1 = 0.04", lines(4))
        Assert.Equal(30, lines.Length)
    End Sub

    ' A strip footing whose data stops short gives no take-off to write, and the click ends quietly.
    <Fact>
    Public Sub Strip_footing_with_short_data_writes_no_text_file()
        Draw("line 0,0 1000,0 xdata=MONG_BANG_TL|1000:1000^1000^500^500")
        Assert.False(IO.File.Exists(ToTextFile(Function(f) f.rdo_mong_bang, "xtl_mb_short.txt")))
    End Sub

    ' Pile caps to a text file: the take-off is the pile cap's (MONG_COC, 1.2 x 1.0 x 0.8), not that of the single
    ' footing (MONG_DON) selected before it.
    <Fact>
    Public Sub Pile_cap_take_off_reads_the_pile_cap_not_a_single_footing()
        Draw("line 0,0 1000,0 xdata=MONG_DON|1000:100^1000^1200^300^500^400^500^600^85.2",
             "line 0,500 1000,500 xdata=MONG_COC|1000:1200^1000^800^400^400^300^300^660^50")
        Dim lines = IO.File.ReadAllLines(ToTextFile(Function(f) f.rdo_mong_coc, "xtl_mc.txt"))
        Assert.Equal("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG CỌC", lines(0))
        Assert.Equal("1.4*1.2*0.1 = 0.168", lines(4))
    End Sub

    ' Pile caps, single footings and beams to AutoCAD go to the project quantity window, columns to
    ' the plan's quantity palette.
    <Fact>
    Public Sub Pile_cap_footing_beam_and_column_to_AutoCAD_open_the_quantity_commands()
        Dim kinds As Func(Of Xuat_Tien_luong_main, Windows.Forms.RadioButton)() = {Function(f) f.rdo_mong_coc, Function(f) f.rdo_mong_don, Function(f) f.rdo_dam}
        For Each kind In kinds
            Run(kind, Function(f) f.Xuat_autocad)
            Assert.Equal({"TKL_VALLAVAN "}, Host.TakeQueued())
        Next
        Run(Function(f) f.rdo_cot, Function(f) f.Xuat_autocad)
        Assert.Equal({"_.XTL_VALLAVAN "}, Host.TakeQueued())
        Assert.Empty(Texts())
    End Sub
End Class
