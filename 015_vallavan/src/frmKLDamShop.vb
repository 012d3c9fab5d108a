' Builds a quantity and cost table for beams in a grid form hosted in AutoCAD, and offers three
' ways to export it. Lay_khoi_luong_MB loads three norm lists and prices them through Calculate.
' It then works out each span's effective length and fills fixed entries 64, 65 and 66 of DKL with
' an area, a volume and a steel total. Rows are built as string lists and copied into the Data123
' grid, and column 6 of that grid gives the label's total. The Excel and clipboard buttons read
' the grid, while the ESPro button serializes DKL, so both carry quantities only after
' Lay_khoi_luong_MB has run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.IO
Imports ExcelDataReader
Imports vallavan.Mat_Bang_Dam
Imports vallavan.DuToan
Imports vallavan.DuToan.TinhDonGia
Imports Newtonsoft.Json
Public Class frmKLDamShop
    ''' <summary>
    ''' DMS and DGT are inputs to TaiFileKhoiLuongDemo and Calculate, and each call to
    ''' Lay_khoi_luong_MB replaces them.
    ''' </summary>
    Dim DMS As New List(Of DinhMuc)
    ''' <summary>
    ''' DKL starts as an empty list, so exporting to ESPro before any calculation writes an empty
    ''' JSON array.
    ''' </summary>
    Public DKL As New List(Of DinhMuc)
    Dim DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' Each beam needs at least one span, because its name and count are copied from span 0. DKL
    ''' must hold at least 67 entries for the fixed indices used below. Lengths are in millimetres:
    ''' the breakdown text scales them by 0.001, and the sums scale by 1e-6 for area and 1e-9 for
    ''' volume.
    ''' </summary>
    Sub Lay_khoi_luong_MB(dams As List(Of Shop_Thep_Dam.DamBT), thepsan As List(Of Mat_Bang_Dam.CauKienInfor))
        Dim ls1 As List(Of List(Of String))
        ls1 = New List(Of List(Of String))()
        Dim l1 As New List(Of String) From {"STT", "Mã hiệu", "Nội dung công việc",
                "Đơn vị", "Khối lượng", "Đơn giá", "Thành tiền", "Tên", "Số lượng", "Dài", "Rộng", "Cao"}
        ls1.Add(l1)

        DGT = TaiFileDinhMuc.TaiFileGiaThang()
        DMS = TaiFileDinhMuc.TaiFile(Nothing)
        DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
        ' The rates are read from section "Setting", falling back to 10.9, 12.0 and 8.0. Calculate
        ' uses them to fill DonGia before the price lists below are captured.
        Dim cpGT = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
        Calculate(DKL, DMS, DGT, CDouble(cpGT, 0), CDouble(cpLN, 0), CDouble(cpVAT, 0))
        Dim the_1 As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList()
        Dim the_MaHieu As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList()
        Dim the_TenCongViec As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList()
        Dim the_DonVi As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList()
        '--
        Dim ls0 As New List(Of List(Of String))
        Dim STT = 0.0
        Dim soThuTu = 1
        ' Every quantity is zeroed after pricing and before this run's entries are updated.
        For Each d In DKL : d.KhoiLuong = 0 : Next
        Dim SF1 = "0.00#"
        Dim SF3$ = "0.######"
        Dim SF4 = "0.####"
        '1'
        For Each dam In dams
            dam.TenDam = dam.Nhips(0).TenDam
            dam.SL = dam.Nhips(0).SL
            If dam.Nhips.Count = 1 Then
                dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1 + dam.Nhips(0).G2
            ElseIf dam.Nhips.Count = 2 Then
                If dam.Nhips(0).H > dam.Nhips(1).H Then
                    dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1 + dam.Nhips(0).G2
                    dam.Nhips(1).LVK = dam.Nhips(1).L + dam.Nhips(1).G2
                Else
                    dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1
                    dam.Nhips(1).LVK = dam.Nhips(1).L + dam.Nhips(1).G1 + dam.Nhips(1).G2
                End If
            ElseIf dam.Nhips.Count > 2 Then
                dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1
                dam.Nhips(dam.Nhips.Count - 1).LVK = dam.Nhips(dam.Nhips.Count - 1).L + dam.Nhips(dam.Nhips.Count - 1).G2
                ' An inner span adds G2 when it is taller than the next span, and G1 when it is
                ' taller than the previous one. The last joint falls to the last span unless the
                ' span before it is taller. Between two inner spans of equal height, neither span
                ' adds the joint.
                For i = 1 To dam.Nhips.Count - 2
                    dam.Nhips(i).LVK = dam.Nhips(i).L
                    If dam.Nhips(i).H > dam.Nhips(i + 1).H Then
                        dam.Nhips(i).LVK += dam.Nhips(i).G2
                    ElseIf i = dam.Nhips.Count - 2 Then
                        dam.Nhips(i + 1).LVK += dam.Nhips(i + 1).G1
                    End If
                    If dam.Nhips(i).H > dam.Nhips(i - 1).H Then
                        dam.Nhips(i).LVK += dam.Nhips(i).G1
                    ElseIf i = 1 Then
                        ' The first joint goes to the first span when it is strictly taller; on
                        ' equal heights the second span takes it.
                        If dam.Nhips(0).H > dam.Nhips(1).H Then
                            dam.Nhips(0).LVK += dam.Nhips(0).G2
                        Else
                            dam.Nhips(1).LVK += dam.Nhips(1).G1
                        End If
                    End If
                Next
            End If
        Next
        '1'
        Dim p = 64
        ' Entry 64 takes the area LVK*2*(H-HS) + L*B summed over the spans, times SL, in square
        ' metres. For SL 2, LVK 5000, H 500, HS 100, L 4800 and B 200, that is
        ' 2*(4,000,000+960,000)*1e-6 = 9.92.
        l1 = New List(Of String)
        l1.Add(soThuTu.ToString)
        l1.Add(the_MaHieu(p))
        l1.Add(the_TenCongViec(p))
        l1.Add(the_DonVi(p))
        Dim lK = New List(Of List(Of String))
        STT = 0 : soThuTu += 1
        For Each dam In dams
            Dim l2 As New List(Of String)
            l2.Add("")
            l2.Add("")
            Dim sl = dam.SL * dam.Nhips.Sum(Function(x) (x.LVK * 2 * (x.H - x.HS) + x.L * x.B)) * 0.000001
            ' In the format string " (SL0)", the 0 is a digit placeholder, so SL 2 prints "
            ' (SL2)". The rest of the line spells out the same sum in metres, with up to six
            ' decimals.
            l2.Add(dam.TenDam & dam.SL.ToString(" (SL" & 0 & ")") & ": " & dam.SL & "*(" & String.Join(" + ", dam.Nhips.Select(Function(x) "(" & (0.001 * x.LVK).ToString(SF3) & "*2*" & (0.001 * (x.H - x.HS)).ToString(SF3) & "+" & (0.001 * x.L).ToString(SF3) & "*" & (0.001 * x.B).ToString(SF3) & ")")) & ") = " & Draws.ToStr(sl, 2))
            l2.Add("")
            l2.Add("")
            STT += sl
            lK.Add(l2)
        Next
        l1.Add(Draws.ToStr(STT, 2))
        ' The format "#,###" prints nothing for zero, so a zero price or amount leaves an empty
        ' cell, which the total loop skips.
        l1.Add(the_1(p).ToString("#,###")) ' Đơn giá'
        l1.Add((the_1(p) * STT).ToString("#,###")) ' Thành Tiền'
        ls1.Add(l1)
        ls1.AddRange(lK)
        Dim t0 = DKL(p)
        ' Each detail row is flattened by joining its cells with no separator, so the empty cells
        ' vanish and only the breakdown text remains.
        TaiFileDinhMuc.UpdateDM(t0, STT, "PHẦN DẦM", lK.Select(Function(x) String.Join("", x)).ToList())
        '2'
        Dim m = 65
        ' Entry 65 takes the volume LVK*(H-HS)*B summed over the spans, times SL, in cubic metres.
        ' With the numbers above, that is 2*5000*400*200*1e-9 = 0.8.
        l1 = New List(Of String)
        l1.Add(soThuTu.ToString)
        l1.Add(the_MaHieu(m))
        l1.Add(the_TenCongViec(m))
        l1.Add(the_DonVi(m))
        lK = New List(Of List(Of String))
        STT = 0 : soThuTu += 1
        For Each dam In dams
            Dim l2 As New List(Of String)
            l2.Add("")
            l2.Add("")
            Dim sl = dam.SL * dam.Nhips.Sum(Function(x) (x.LVK * (x.H - x.HS) * x.B)) * 0.000000001
            l2.Add(dam.TenDam & dam.SL.ToString(" (SL" & 0 & ")") & ": " & dam.SL & "*(" & String.Join(" + ", dam.Nhips.Select(Function(x) (0.001 * x.LVK).ToString(SF3) & "*" & (0.001 * x.B).ToString(SF3) & "*" & (0.001 * (x.H - x.HS)).ToString(SF3))) & ") = " & Draws.ToStr(sl, 2))
            l2.Add("")
            l2.Add("")
            STT += sl
            lK.Add(l2)
        Next
        l1.Add(Draws.ToStr(STT, 2))
        l1.Add(the_1(m).ToString("#,###")) ' Đơn giá'
        l1.Add((the_1(m) * STT).ToString("#,###")) ' Thành Tiền'
        ls1.Add(l1)
        ls1.AddRange(lK)
        Dim t1 = DKL(m)
        TaiFileDinhMuc.UpdateDM(t1, STT, "PHẦN DẦM", lK.Select(Function(x) String.Join("", x)).ToList())
        '3'
        Dim n = 66
        ' A missing steel list counts as empty, so its sum is 0 and the steel item is skipped.
        If thepsan Is Nothing Then
            thepsan = New List(Of Mat_Bang_Dam.CauKienInfor)
        End If
        Dim thep_ As Double
        thep_ = thepsan.Sum(Function(x) DocBangTongHopThep.D10(x.Steels) + DocBangTongHopThep.D18(x.Steels) + DocBangTongHopThep.D18p(x.Steels))
        ' Entry 66 is written and updated only when the steel total is above 0.01. Its single
        ' detail line repeats the total on both sides.
        If thep_ > 0.01 Then
            l1 = New List(Of String)
            l1.Add(soThuTu.ToString)
            l1.Add(the_MaHieu(n))
            l1.Add(the_TenCongViec(n))
            l1.Add(the_DonVi(n))
            lK = New List(Of List(Of String))
            STT = 0 : soThuTu += 1
            Dim l2 As New List(Of String)
            l2.Add("")
            l2.Add("")
            l2.Add("Tổng thép: " & Draws.ToStr(thep_, 2) & " = " & Draws.ToStr(thep_, 2))
            l2.Add("")
            l2.Add("")
            STT += thep_
            lK.Add(l2)
            l1.Add(Draws.ToStr(STT, 2))
            l1.Add(the_1(n).ToString("#,###")) ' Đơn giá'
            l1.Add((the_1(n) * STT).ToString("#,###")) ' Thành Tiền'
            ls1.Add(l1)
            ls1.AddRange(lK)
            Dim t3 = DKL(n)
            TaiFileDinhMuc.UpdateDM(t3, STT, "PHẦN DẦM", lK.Select(Function(x) String.Join("", x)).ToList())
        End If

        Dim TONG As Double = 0
        ' The header is skipped. Detail rows have five cells and fail the count test, so only item
        ' rows with a non-empty amount add to the total. Their formatted amount text is converted
        ' back to a number when it is added.
        For Each line In ls1.Skip(1)
            If line.Count >= 6 AndAlso line(6) <> "" Then
                TONG += line(6)
            End If
        Next
        txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần dầm là: " & TONG.ToString("#,###") & " VNĐ"
        If ls1.Count > 1 Then
            ' The grid is refilled with the header as its first row, so both grid exports also
            ' carry the header.
            Data123.Rows.Clear()
            For Each row In ls1
                Data123.Rows.Add(row.ToArray)  '16.03.25  
            Next
        End If
    End Sub

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim active_main_Form = New Active_main
        ' When Kiem_Tra_Ban_Quyen99 is False, the Active_main form is shown modally through
        ' AutoCAD and the export does not run.
        If active_main_Form.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_main_Form)
            Exit Sub
        End If
        Xuat_tl_excel_New251224(Data123) '16 3 25
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim active_main_Form = New Active_main
        ' This uses the same gate as the Excel export, and an empty grid then exits without a
        ' message.
        If active_main_Form.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_main_Form)
            Exit Sub
        End If
        If Data123.Rows.Count = 0 Then Exit Sub

        Dim excelRows As New List(Of String)

        For Each dataRow As DataGridViewRow In Data123.Rows
            Dim rowValues As New List(Of String)

            For Each cell As DataGridViewCell In dataRow.Cells
                rowValues.Add(If(cell.Value IsNot Nothing, cell.Value.ToString(), ""))
            Next

            ' Cells are joined with tabs and rows with line feeds, which Excel splits into columns
            ' and rows on paste. Null cells become empty strings so the columns stay aligned.
            excelRows.Add(String.Join(vbTab, rowValues))
        Next
        System.Windows.Clipboard.SetText(String.Join(vbLf, excelRows))
        System.Windows.MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        Dim path__ = Files.GetSavePath(Me.GetType.FullName, "ExportPath", "",
                                       "", "ESPro quantity file (*.esp)|*.esp", True)
        ' A cancelled or empty path ends the export. Otherwise any existing file is deleted and
        ' the whole DKL list is written as JSON, with whatever quantities the last calculation
        ' left in it.
        If path__ Is Nothing OrElse path__ = "" Then Exit Sub
        If File.Exists(path__) Then File.Delete(path__)
        If Not File.Exists(path__) Then
            File.WriteAllText(path__, JsonConvert.SerializeObject(DKL))
        End If
    End Sub
End Class
