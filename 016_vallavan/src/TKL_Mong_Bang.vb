' Builds a cost-estimate table for strip foundations. It loads norm, price and demo quantity
' lists, prices them, and zeroes every quantity. Then, for each work item at fixed positions 8
' through 15 of DKL, it appends one summary row followed by detail rows. Items 8–12 go through
' mdll_TKL.ThemHangMucBang, which takes per-strip lambdas for the quantity, the explanation text
' and the dimension cells. Items 13–15 are built inline here: side areas, steel weights, and
' concrete volume less solid-intersection volumes. Each inline total is written back into its DKL
' entry with UpdateDM, and the grand total and rows finally go to the text box and DataGrid.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam

Public Class TKL_Mong_Bang
    ''' <summary>
    ''' Norm list loaded from TaiFile; it is passed to TaiFileKhoiLuongDemo and
    ''' TinhDonGia.Calculate.
    ''' </summary>
    Dim DMS As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Quantity list that the table rows index by fixed position; it is public so callers can read
    ''' the totals that UpdateDM stores after the Sub runs.
    ''' </summary>
    Public DKL As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Price list from TaiFileGiaThang, used only as an input to TinhDonGia.Calculate.
    ''' </summary>
    Dim DGT As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Preconditions: wpfs must be non-empty, because wpfs(0) and Average throw otherwise. DKL must
    ''' hold at least 16 entries, because indices up to 15 are read. dtg_Tong_KL must not be
    ''' Nothing. txt_tong_gia_tri_cong_trinh and thepsan may be Nothing. slc multiplies the
    ''' column-neck rows.
    ''' </summary>
    Sub DuToanMongBang_New(dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox, wpfs As List(Of Mat_Bang_Dam.MongBang), intersections_top As List(Of Solid3d), intersections_bot As List(Of Solid3d), thepsan As Mat_Bang_Dam.CauKienInfor, slc As Integer)
        ' Every row in ds has the 12 cells named by the header below, so the detail rows pad
        ' unused cells with empty strings.
        Dim ds As New List(Of List(Of String))
        Dim ds0 As New List(Of String)
        ds0.Add("STT")
        ds0.Add("Mã hiệu")
        ds0.Add("Nội dung công việc")
        ds0.Add("Đơn vị")
        ds0.Add("Khối lượng")
        ds0.Add("Đơn giá")
        ds0.Add("Thành tiền")
        ds0.Add("Tên")
        ds0.Add("Số lượng")
        ds0.Add("Dài")
        ds0.Add("Rộng")
        ds0.Add("Cao")

        ds.Add(ds0)
        Dim stt As Integer = 1
        ' The load order matters: DMS must exist before TaiFileKhoiLuongDemo builds DKL from it.
        DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
        DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
        DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

        ' The three rate settings fall back to 10.9, 12.0 and 8.0 when nothing is stored, and each
        ' is converted with Maths.CDouble using 0 as its second argument.
        Dim cpGT As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")

        ' Runs after all three lists are loaded and before the DonGia values are copied into
        ' Don_gia below, so the copied prices are the computed ones.
        DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, Mat_Bang_Dam.Maths.CDouble(cpGT, 0), Mat_Bang_Dam.Maths.CDouble(cpLN, 0), Mat_Bang_Dam.Maths.CDouble(cpVAT, 0))

        Dim Ma_hieus As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
        Dim Ten_cong_viec As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
        Dim Don_vi As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList
        Dim Don_gia As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
        ' Quantities from the demo file are cleared so the only quantities left are the ones this
        ' method computes.
        For Each item In DKL
            item.KhoiLuong = 0
        Next
        Dim fm As String = "0.###"
        Dim fm4 As String = "0.####"

        'Mong bang

        Dim rac As Double = 0.2
        ' raf, rac and raa split one quantity into 80%, 20% and 70% shares for items 8, 9 and 10;
        ' the remaining variable ra supplies the 30% that raa complements.
        Dim raf = 1 - rac
        Dim ra = 0.3
        Dim raa = 1 - ra

        ' Item 8 per strip is 0.8 × Count × Hdm × GetBTLBPValue × W × 1.3. For example, Count 2,
        ' Hdm 1.5, a value of 10 and W 1.2 give 0.8·2·1.5·10·1.2·1.3 = 37.44.
        mdll_TKL.ThemHangMucBang(ds, stt, 8, Ma_hieus, Ten_cong_viec, Don_vi, Don_gia, DKL, wpfs, Function(wpf) raf * wpf.Count * wpf.Hdm * ExportKLMB.GetBTLBPValue(wpf, fm, "(", ")") * wpf.W * 1.3, Function(wpf, val) wpf.Name & ": " & (raf).ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm) & "*" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.W.ToString(fm) & "*1.3 = " & val.ToString(fm4), Function(wpf) New List(Of String) From {wpf.Name, wpf.Count.ToString, ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm), wpf.W.ToString(fm), wpf.Hdm.ToString(fm)}, "MÓNG BĂNG", fm4)

        mdll_TKL.ThemHangMucBang(ds, stt, 9, Ma_hieus, Ten_cong_viec, Don_vi, Don_gia, DKL, wpfs, Function(wpf) rac * wpf.Count * wpf.Hdm * ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * wpf.W * 1.3, Function(wpf, val) wpf.Name & " : " & (rac).ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm) & "*" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.W.ToString(fm) & "*1.3 = " & val.ToString(fm4), Function(wpf) New List(Of String) From {wpf.Name, wpf.Count.ToString, ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm), wpf.W.ToString(fm), wpf.Hdm.ToString(fm)}, "MÓNG BĂNG", fm4)

        mdll_TKL.ThemHangMucBang(ds, stt, 10, Ma_hieus, Ten_cong_viec, Don_vi, Don_gia, DKL, wpfs, Function(wpf) raa * wpf.Count * wpf.Hdm * ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * wpf.W * 1.3, Function(wpf, val) wpf.Name & ": " & (raa).ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm) & "*" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.W.ToString(fm) & "*1.3 = " & val.ToString(fm4), Function(wpf) New List(Of String) From {wpf.Name, wpf.Count.ToString, ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm), wpf.W.ToString(fm), wpf.Hdm.ToString(fm)}, "MÓNG BĂNG", fm4)

        ' Item 11 is the perimeter of a pad widened by 0.1 on each side, times 0.1 height, times 2
        ' for the two pairs of sides. For example, value 10 and W 1.2 with Count 1 give
        ' 2·(10.2+1.4)·0.1 = 2.32.
        mdll_TKL.ThemHangMucBang(ds, stt, 11, Ma_hieus, Ten_cong_viec, Don_vi, Don_gia, DKL, wpfs, Function(wpf) wpf.Count * 2 * (ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") + 0.2 + (wpf.W + 0.2)) * 0.1, Function(wpf, val) wpf.Name & " :  " & wpf.Count & "*" & 2 & "*((0.1+" & ExportKLMB.GetBTLBP(wpf, fm) & "+0.1)+(0.1+" & wpf.W.ToString(fm) & "+0.1))*0.1 = " & val.ToString(fm4), Function(wpf) New List(Of String) From {wpf.Name, wpf.Count.ToString, (ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") + 0.2).ToString(fm), (wpf.W + 0.2).ToString(fm), "0.1"}, "MÓNG BĂNG", fm4)

        ' Item 12 is the same widened pad as a volume: (value+0.2)·(W+0.2)·0.1 per strip.
        mdll_TKL.ThemHangMucBang(ds, stt, 12, Ma_hieus, Ten_cong_viec, Don_vi, Don_gia, DKL, wpfs, Function(wpf) wpf.Count * ((ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") + 0.2) * (wpf.W + 0.2) * 0.1), Function(wpf, val) wpf.Name & ": " & wpf.Count & "*((0.1+" & ExportKLMB.GetBTLBP(wpf, fm) & "+0.1)*(0.1+" & wpf.W.ToString(fm) & "+0.1)*0.1) = " & val.ToString(fm4), Function(wpf) New List(Of String) From {wpf.Name, wpf.Count.ToString, (ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") + 0.2).ToString(fm), (wpf.W + 0.2).ToString(fm), "0.1"}, "MÓNG BĂNG", fm4)

        ' Item 13 is built inline. Its summary row is filled only after the details are summed, so
        ' the quantity and money cells are appended later.
        ds0 = New List(Of String)
        ds0.Add(stt.ToString)
        ds0.Add(Ma_hieus(13))
        ds0.Add(Ten_cong_viec(13))
        ds0.Add(Don_vi(13))
        stt += 1
        Dim ds1 As New List(Of List(Of String))
        Dim sum As Double = 0
        ds1.Add(New List(Of String) From {"", "", "Đế móng", "", "", "", "", "", "", "", "", ""})
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            ' The base contributes both long faces: 2 × length value × H1 per strip.
            Dim kl = wpf.Count * 2 * (ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * wpf.H1)
            Dim ds3 As New List(Of String)
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name & ": " & wpf.Count & "*2*(" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.H1.ToString(fm) & ") = " & kl.ToString(fm4))
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name)
            ds3.Add(wpf.Count.ToString)
            ds3.Add(ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm))
            ds3.Add("")
            ds3.Add(wpf.H1.ToString(fm))
            ' The string is converted back to Double, so each line adds its value rounded to four
            ' decimals and the total agrees with the displayed lines.
            sum += kl.ToString(fm4)
            ds1.Add(ds3)
        Next
        ds1.Add(New List(Of String) From {"", "", "Dầm móng", "", "", "", "", "", "", "", "", ""})
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            ' The beam side height excludes the base H1 and the sloped part H2.
            Dim kl = wpf.Count * 2 * ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * (wpf.Hd - wpf.H1 - wpf.H2)
            Dim ds3 As New List(Of String)
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name & ": " & wpf.Count & "*2*" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*(" & wpf.Hd.ToString(fm) & "-" & wpf.H1.ToString(fm) & "-" & wpf.H2.ToString(fm) & ") = " & kl.ToString(fm4))
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name)
            ds3.Add(wpf.Count.ToString)
            ds3.Add(ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm))
            ds3.Add("")
            ds3.Add((wpf.Hd - wpf.H1 - wpf.H2).ToString(fm))
            sum += kl.ToString(fm4)
            ds1.Add(ds3)
        Next

        ds1.Add(New List(Of String) From {"", "", "Cổ cột", "", "", "", "", "", "", "", "", ""})

        ' Only the first strip's B is used as the square column side for every column.
        Dim sum_B As Double = wpfs(0).B
        ' Perimeter of a B×B column, 2·(B+B), times slc columns. The height is the difference
        ' between the average Hdm and the average Hd over all strips.
        Dim kl_co_cot As Double = slc * 2 * (sum_B + sum_B)
        Dim kl_co_cot2 As Double = kl_co_cot * (wpfs.Average(Function(x) x.Hdm) - wpfs.Average(Function(x) x.Hd))
        ds1.Add(New List(Of String) From {"", "", slc & "*2*(" & wpfs(0).B.ToString(fm) & "+" & wpfs(0).B.ToString(fm) & ")*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm) & ") = " & kl_co_cot2.ToString(fm4), "", "", "", "", "", slc.ToString, wpfs(0).B.ToString(fm), wpfs(0).B.ToString(fm), (wpfs.Average(Function(x) x.Hdm) - wpfs.Average(Function(x) x.Hd)).ToString(fm)})

        sum += kl_co_cot2.ToString(fm4)

        ds0.Add(Draws.ToStr(sum, 2))
        ' With the "#,###" format a zero price or amount prints as an empty cell.
        ds0.Add(Don_gia(13).ToString("#,###"))
        ds0.Add((Don_gia(13) * sum).ToString("#,###"))
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds.Add(ds0)
        ds.AddRange(ds1)

        ' Each detail row is joined with tabs after dropping its last five cells (Tên, Số lượng,
        ' Dài, Rộng, Cao), leaving the seven estimate columns.
        DuToan.TaiFileDinhMuc.UpdateDM(DKL(13), sum, "MÓNG BĂNG", ds1.Select(Function(x) String.Join(vbTab, x.Take(x.Count - 5))).ToList)

        ds0 = New List(Of String)
        ds0.Add(stt.ToString)
        ds0.Add(Ma_hieus(14))
        ds0.Add(Ten_cong_viec(14))
        ds0.Add(Don_vi(14))
        stt += 1
        ds1 = New List(Of List(Of String))
        sum = 0
        ' A missing steel record or steel list is replaced with empty ones, so the three
        ' DocBangTongHopThep calls always receive a list.
        If thepsan Is Nothing Then
            thepsan = New Mat_Bang_Dam.CauKienInfor
        End If
        If thepsan.Steels Is Nothing Then
            thepsan.Steels = New List(Of Mat_Bang_Dam.SteelInfor)
        End If
        Dim d10 As Double = Mat_Bang_Dam.DocBangTongHopThep.D10(thepsan.Steels)
        ds1.Add(New List(Of String) From {"", "", "Thép móng băng đường kính d<=10: " & d10.ToString("0.0#"), "", "", "", "", "", "", "", "", ""})
        sum += d10

        Dim d18 As Double = Mat_Bang_Dam.DocBangTongHopThep.D18(thepsan.Steels)
        ' All three diameter groups are summed into item 14, including d18p, whose row is added
        ' after the 10–18 row.
        sum += d18
        Dim d18p As Double = Mat_Bang_Dam.DocBangTongHopThep.D18p(thepsan.Steels)
        sum += d18p
        ds1.Add(New List(Of String) From {"", "", "Thép móng băng đường kính 10<=d<=18: " & d18.ToString("0.0#"), "", "", "", "", "", "", "", "", ""})


        ds1.Add(New List(Of String) From {"", "", "Thép móng băng đường kính d>=18: " & d18p.ToString("0.0#"), "", "", "", "", "", "", "", "", ""})

        ds0.Add(Draws.ToStr(sum, 2))
        ds0.Add(Don_gia(14).ToString("#,###"))
        ds0.Add((Don_gia(14) * sum).ToString("#,###"))
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds.Add(ds0)
        ds.AddRange(ds1)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(14), sum, "MÓNG BĂNG", ds1.Select(Function(x) String.Join(vbTab, x.Take(x.Count - 5))).ToList)

        ' Item 15 sums concrete volumes. Base, flange, beam and neck rows are added, and the
        ' intersection solids are subtracted after the base block and after the beam block.
        ds0 = New List(Of String)
        ds0.Add(stt.ToString)
        ds0.Add(Ma_hieus(15))
        ds0.Add(Ten_cong_viec(15))
        ds0.Add(Don_vi(15))

        stt += 1
        ds1 = New List(Of List(Of String))
        sum = 0
        ds1.Add(New List(Of String) From {"", "", "Đế móng", "", "", "", "", "", "", "", "", ""})
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            ' Base block per strip: Count × length value × W × H1.
            Dim kl = wpf.Count * ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * wpf.W * wpf.H1
            Dim ds3 As New List(Of String)
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name & ": " & wpf.Count & "*" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.W.ToString(fm) & "*" & wpf.H1.ToString(fm) & " = " & kl.ToString(fm4))
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name)
            ds3.Add(wpf.Count.ToString)
            ds3.Add(ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")").ToString(fm))
            ds3.Add(wpf.W.ToString(fm))
            ds3.Add(wpf.H1.ToString(fm))
            sum += kl.ToString(fm4)
            ds1.Add(ds3)
        Next

        ' Solid3d volumes are multiplied by 0.001 three times, which turns cubic millimetres into
        ' cubic metres when the drawing is in millimetres.
        sum = sum - (intersections_bot.Sum(Function(x) x.MassProperties.Volume)) * 0.001 * 0.001 * 0.001
        Dim daaa As New List(Of String)
        daaa.Add("")
        daaa.Add("")
        ' The deduction row repeats the same sum so the displayed figure matches what was
        ' subtracted.
        daaa.Add("Trừ giao: -" & (intersections_bot.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(fm4))
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        ds1.Add(daaa)


        ds1.Add(New List(Of String) From {"", "", "Cánh móng", "", "", "", "", "", "", "", "", ""})


        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            ' Prismoid formula H2/6·(A1 + (a1+a2)(b1+b2) + A2) for a sloped block with a bottom of
            ' value×W and a top of L×B. For example, H2 0.3, value 10, W 1.2, L 10 and B 0.3 give
            ' 0.05·(12+30+3) = 2.25, matching a trapezoid area of 0.225 times length 10.
            Dim kl = wpf.Count * wpf.H2 / 6 * ((ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") * wpf.W) + ((ExportKLMB.GetBTLBPValue(wpf, "0.00", "(", ")") + wpf.L) * (wpf.W + wpf.B)) + (wpf.L * wpf.B))
            Dim ds3 As New List(Of String)
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name & " :  " & wpf.Count & "*" & wpf.H2.ToString(fm) & "/6*(" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "*" & wpf.W.ToString(fm) & "+(" & ExportKLMB.GetBTLBP(wpf, fm, "(", ")") & "+" & wpf.L.ToString(fm) & ")*(" & wpf.W.ToString(fm) & "+" & wpf.B.ToString(fm) & ")+" & wpf.L.ToString(fm) & "*" & wpf.B.ToString(fm) & ") = " & kl.ToString(fm4))
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name)
            ds3.Add(wpf.Count.ToString)
            ds3.Add(wpf.L.ToString(fm))
            ds3.Add(wpf.W.ToString(fm))
            ds3.Add(wpf.H2.ToString(fm))
            sum += kl.ToString(fm4)
            ds1.Add(ds3)
        Next

        ds1.Add(New List(Of String) From {"", "", "Dầm móng", "", "", "", "", "", "", "", "", ""})
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            ' The beam volume uses L and B rather than the base dimensions, with the same net
            ' height as the beam rows in item 13.
            Dim kl = wpf.Count * wpf.L * wpf.B * (wpf.Hd - wpf.H1 - wpf.H2)
            Dim ds3 As New List(Of String)
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name & " :  " & wpf.Count & "*" & wpf.L.ToString(fm) & "*" & wpf.B.ToString(fm) & "*(" & wpf.Hd.ToString(fm) & "-" & wpf.H1.ToString(fm) & "-" & wpf.H2.ToString(fm) & ") = " & kl.ToString(fm4))
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add("")
            ds3.Add(wpf.Name)
            ds3.Add(wpf.Count.ToString)
            ds3.Add(wpf.L.ToString(fm))
            ds3.Add(wpf.B.ToString(fm))
            ds3.Add((wpf.Hd - wpf.H1 - wpf.H2).ToString(fm))
            sum += kl.ToString(fm4)
            ds1.Add(ds3)
        Next
        ' The top intersections are subtracted only after the beam rows have been summed.
        sum = sum - (intersections_top.Sum(Function(x) x.MassProperties.Volume)) * 0.001 * 0.001 * 0.001
        daaa = New List(Of String)
        daaa.Add("")
        daaa.Add("")
        daaa.Add("Trừ giao: -" & (intersections_top.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(fm4))
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        daaa.Add("")
        ds1.Add(daaa)
        ds1.Add(New List(Of String) From {"", "", "Cổ cột", "", "", "", "", "", "", "", "", ""})
        ' Column-neck volume is slc × B × B using the first strip's B.
        Dim kl_co_cot_top As Double = slc * wpfs(0).B * wpfs(0).B
        kl_co_cot2 = kl_co_cot_top * (wpfs.Average(Function(x) x.Hdm) - wpfs.Average(Function(x) x.Hd))
        ' Unlike the other rows, this value is added without the four-decimal string rounding.
        sum += kl_co_cot2
        ds1.Add(New List(Of String) From {"", "", slc & "*" & wpfs(0).B.ToString(fm) & "*" & wpfs(0).B.ToString(fm) & "*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm) & ") = " & kl_co_cot2.ToString(fm4), "", "", "", "", "", slc.ToString, wpfs(0).B.ToString(fm), wpfs(0).B.ToString(fm), (wpfs.Average(Function(x) x.Hdm) - wpfs.Average(Function(x) x.Hd)).ToString(fm)})


        ds0.Add(Draws.ToStr(sum, 2))
        ds0.Add(Don_gia(15).ToString("#,###"))
        ds0.Add((Don_gia(15) * sum).ToString("#,###"))
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds0.Add("")
        ds.Add(ds0)
        ds.AddRange(ds1)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(15), sum, "MÓNG BĂNG", ds1.Select(Function(x) String.Join(vbTab, x.Take(x.Count - 5))).ToList)

        ' The grand total is taken over all rows in ds, including those that ThemHangMucBang added
        ' for items 8–12.
        Dim rs As Double = mdll_TKL.TinhTongCong(ds)
        If Not txt_tong_gia_tri_cong_trinh Is Nothing Then
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & rs.ToString("#,###") & " VNĐ"
        End If
        ' The grid is filled only when at least one row exists besides the header.
        If ds.Count > 1 Then
            dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(ds).DefaultView
        End If

    End Sub
End Class
