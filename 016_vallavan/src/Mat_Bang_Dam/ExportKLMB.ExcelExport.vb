' Builds a Vietnamese strip-foundation quantity-estimate sheet in Excel from a list of MongBang
' records, two lists of AutoCAD solids and a rebar source. Export writes eight numbered work items
' in turn. For each record it puts a quantity formula into column E and lets Excel evaluate it. It
' then reads the number back, clears the cell and writes a readable "name: expression = value"
' line into column C instead. The read-back values are gathered per item and joined into a literal
' SUM formula on the item's header row, and a single row cursor carries the position from one item
' to the next, so the order of the sections fixes the layout.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports vallavan.Mat_Bang_Dam.ExportKLSanWPF

Namespace Mat_Bang_Dam
Partial Module ExportKLMB

    ''' <summary>
    ''' wpfs must hold at least one record, because the column-neck rows read wpfs(0) and call
    ''' Average, which throws on an empty sequence. slc goes straight into the column-neck formulas
    ''' as a multiplier. thepsan is handed only to ExportCaukienThepMBs. The two solid lists only
    ''' feed the intersection deductions of item 8.
    ''' </summary>
    Sub Export(ByVal wpfs As List(Of MongBang),
               ByVal intersections_top As List(Of Solid3d),
               ByVal intersections_bot As List(Of Solid3d),
               ByVal thepsan As CauKienInfor, ByVal slc As Integer)
        ' StartExcel is given True. When it yields Nothing the method returns before any
        ' application setting is changed, so nothing needs restoring.
        Dim app As Excel.Application = Excels.StartExcel(True)
        If (app Is Nothing) Then Return
        ' Alerts and screen updating are switched off for the bulk cell writes and switched back
        ' on as the last steps of the method.
        app.DisplayAlerts = False
        app.ScreenUpdating = False
        app.StandardFont = "Times New Roman"
        app.StandardFontSize = 11

        Dim oMissing = System.Reflection.Missing.Value
        ' Writes go to the first worksheet of whichever workbook is active after StartExcel, and
        ' any existing contents in the touched cells are overwritten.
        Dim wb As Excel.Workbook = app.ActiveWorkbook
        ' ws is inferred as Object because Worksheets.Item returns Object, so every ws.Cells,
        ' ws.Range, ws.Columns and ws.Rows call below is late-bound and resolved at run time.
        Dim ws = wb.Worksheets.Item(1)
        Dim cll As Excel.Range = ws.Cells(1, 1)
        Dim cell1 As String = cll.Address()

        Dim tenBang As String = "BẢNG KHỐI LƯỢNG DỰ TOÁN MÓNG BĂNG"

        Dim header As String() = ("STT" & vbTab & "Mã hiệu" & vbTab & "Nội dung công việc" & vbTab & "Đơn vị" & vbTab & "Khối lượng" & vbTab & "Đơn giá" & vbTab & "Thành tiền").Split(vbTab)
        ' The seven widths match the seven header captions, columns A to G. Column C is widest
        ' because it holds the long descriptions and the formula lines.
        Dim colsWidth = New List(Of Double) From {5, 10, 60, 10, 12, 12, 12}
        ' Rows 1 to 4 are the title, a spacer, a zero-height row that hides row 3, and the header
        ' row.
        Dim rowsHeight = New List(Of Double) From {30, 15, 0, 25}

        For i As Integer = 0 To colsWidth.Count - 1
            ws.Columns(i + 1).ColumnWidth = colsWidth(i)
        Next

        For i As Integer = 0 To rowsHeight.Count - 1
            ws.Rows(i + 1).RowHeight = rowsHeight(i)
        Next

        Dim headers As String() = (vbTab & vbTab & vbTab & vbTab & "Cấu kiện" & vbTab & "Số lượng" & vbTab & "Dài" & vbTab & "Rộng" & vbTab & "Cao" & vbTab & "Cộng" & vbTab & "Tổng" & vbTab & vbTab).Split(vbTab)

        Dim nf As String = "0.00#"
        Dim nf00 As String = "0.###"
        Dim nf0000 As String = "0.####"
        ' The number format keeps the "." decimal point that NumberFormat expects. System
        ' separators are switched off next and restored only at the end of the method. No
        ' Try/Finally wraps this, so an exception on the way leaves them off and leaves alerts and
        ' screen updating disabled.
        Dim culNF As String = nf
        Dim udSysSeparate = app.UseSystemSeparators
        app.UseSystemSeparators = False
        Dim oldCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Switching the thread to InvariantCulture makes every Double.ToString below emit "." as
        ' the decimal separator with no group separators, which the formula strings written to
        ' Value2 need. For example, 1.5 becomes "1.5" rather than "1,5" under a comma-decimal
        ' culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        Princ("Export: NumberFormat=" & culNF, "")

        ' r is the row cursor shared by all eight items, and each section starts where the
        ' previous one left r.
        Dim r As Integer = 1
        Dim c As Integer = 1

        ws.Cells(r, c).Value2 = tenBang

        ' The title spans A1:G1, merged and centred.
        Dim cll01 As Excel.Range = ws.Range(ws.Cells(1, 1), ws.Cells(1, 7))
        With cll01
            .Font.Bold = True
            .Font.Size = 16
            .Merge()
            .Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        End With

        ' Three increments move r from 1 to 4, the header row.
        r += 1
        r += 1
        r += 1
        Dim cll02 As Excel.Range = ws.Range(ws.Cells(4, 1), ws.Cells(4, 7))
        With cll02
            .Font.Bold = True
            .Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        End With

        ExportKLSanWPF.SetBorders(cll02)

        For ind As Integer = 0 To header.Length - 1
            ws.Cells(r, c + ind).Value2 = header(ind)
            ws.Cells(r, c + ind).WrapText = True
        Next

        ' c becomes 0 so the detail writes below address absolute columns (1 + c is column A), and
        ' r is set back to header row 4.
        c = 0
        r = 4

        r += 1

        ws.Cells(r, 1 + c).Value2 = "1"
        ws.Cells(r, 2 + c).Value2 = "AB.25112"
        ws.Cells(r, 3 + c).Value2 = "Đào móng băng bằng máy đào (Bằng 80% KL đào)"
        ws.Cells(r, 4 + c).Value2 = "m3"
        ws.Cells(r, 4 + c).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4 + c).VerticalAlignment = XlVAlign.xlVAlignCenter

        Dim cll0 As Excel.Range = ws.Range(ws.Cells(r, 1 + c), ws.Cells(r, header.Length + c))
        cll0.Font.Bold = True

        ' pt and pt1 split the excavated volume 20/80 between hand digging (item 2) and machine
        ' digging (item 1). With pt = 0.2, pt1 is 0.8 and ToString("0.0%") yields "80.0%", which
        ' Excel reads as 0.8 inside a formula.
        Dim pt = 0.2
        Dim pt1 = 1 - pt
        Dim sr As Integer
        sr = r
        ' This relative range sum is replaced at the end of the item by a SUM of the read-back
        ' values.
        ws.Cells(r, 5).Value2 = "=sum(r[1]c:r[" & wpfs.Count + 2 & "]c)"
        ws.Cells(r, 5).NumberFormat = "0.0###"
        Dim vos As List(Of Double)
        vos = New List(Of Double)
        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Volume = 80% × Count × Hdm × (BT + L + BP) × W × 1.3, with each dimension rounded to
            ' three decimals by "0.###". For example, Count 2, Hdm 1.5, BT 0.3, L 10, BP 0.3 and W
            ' 1.2 give "=80.0%*2*1.5*(0.3+10+0.3)*1.2*1.3", which Excel evaluates to 39.6864.
            ws.Cells(r, 5).Value2 = "=" & pt1.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*(" & wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" &
                wpf.W.ToString(nf00) & "*1.3"
            ws.Cells(r, 5).NumberFormat = culNF
            ' Excel serves as the calculator here. The formula result is read back from Value2 and
            ' converted with CDouble (passing 0), then the cell is cleared so that column E holds
            ' only the item total.
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ' The same expression is repeated as text in column C, with the percentage shown as
            ' "80%", the length term supplied by GetBTLBP and the result given to four decimals,
            ' e.g. "... = 39.6864".
            ws.Cells(r, 3).Value2 = wpf.Name & ": " & pt1.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "*1.3 = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        vos.Add(CDouble(ws.Cells(r, 5).Value2, 0))

        ' The header total is a SUM of literal numbers, not of cell references, so it does not
        ' follow later edits to the detail rows. Each value is re-rounded to three decimals, so
        ' 39.6864 is written as 39.686.
        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        ' r now points one row below the last detail row, where the next item's header goes, and
        ' the border range runs from the item header down to and including that row.
        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1 + c), ws.Cells(r, header.Length + c))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "2"
        ws.Cells(r, 2).Value2 = "AB.11322"
        ws.Cells(r, 3).Value2 = "Đào móng Băng băng bằng thủ công (Bằng 20% KL đào)"
        ws.Cells(r, 4).Value2 = "m3"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        vos = New List(Of Double)
        sr = r
        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' This is the same volume as item 1 at the 20% share, so the example record gives
            ' 9.9216.
            ws.Cells(r, 5).Value2 = "=" & pt.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*(" & wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" &
                wpf.W.ToString(nf00) & "*1.3"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & pt.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "*1.3 = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "3"
        ws.Cells(r, 2).Value2 = "AB.65110"
        ws.Cells(r, 3).Value2 = "Đắp đất bằng đầm đất cầm tay 70kg, độ chặt Y/C K = 0,85"
        ws.Cells(r, 4).Value2 = "m3"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        sr = r
        vos = New List(Of Double)

        Dim timeH, pH As Double
        ' Backfill takes 70% of the same excavation volume (pH = 1 − 0.3), so the example record
        ' gives 34.7256.
        timeH = 0.3
        pH = 1 - timeH
        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ws.Cells(r, 5).Value2 = "=" & pH.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*(" & wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" &
                wpf.W.ToString(nf00) & "*1.3"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & pH.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(nf00) & "*" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "*1.3 = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "4"
        ws.Cells(r, 2).Value2 = "AB.81111"
        ws.Cells(r, 3).Value2 = "Ván khuôn cho bê tông lót móng Băng"
        ws.Cells(r, 4).Value2 = "m2"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        sr = r
        vos = New List(Of Double)
        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Lining formwork area = Count × 2 × ((BT + L + BP) + W) × 0.1, the lining perimeter
            ' times a 0.1 edge height. For the example record that is 2*2*(10.6+1.2)*0.1 = 4.72.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*" & 2 & "*((" & wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")+" &
                wpf.W.ToString(nf00) & ")*0.1"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & 2 & "*(" & GetBTLBP(wpf, nf00, "(", ")") & "+" & wpf.W.ToString(nf00) & ")*0.1 = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "5"
        ws.Cells(r, 2).Value2 = "AB.11111"
        ws.Cells(r, 3).Value2 = "Bê tông lót móng Băng sản xuất bằng máy trộn, đổ bằng thủ công, M100, đá 4x6"
        ws.Cells(r, 4).Value2 = "m3"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        sr = r
        vos = New List(Of Double)
        ws.Cells(r, 5).Value2 = "=sum(r[1]c:r[" & wpfs.Count + 2 & "]c)"
        ws.Cells(r, 5).NumberFormat = "0.0###"
        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Lining concrete = Count × (BT + L + BP) × W × 0.1, so the example record gives
            ' 2*10.6*1.2*0.1 = 2.544.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*((" & wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" & wpf.W.ToString(nf00) & "*0.1)"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*(" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "*0.1) = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "6"
        ws.Cells(r, 2).Value2 = "AB.81111"
        ws.Cells(r, 3).Value2 = "Ván khuôn móng Băng"
        ws.Cells(r, 4).Value2 = "m2"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        '1.Foot
        sr = r
        ' One vos list collects the foot, beam and column-neck areas, so the item total at row sr
        ' covers all three sub-groups.
        vos = New List(Of Double)

        r += 1
        ' Sub-group captions sit alone in column C and add no value to vos.
        ws.Cells(r, 3).Value2 = "Đế móng"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Foot formwork = Count × 2 × (BT + L + BP) × H1, both long sides of the foot at
            ' height H1. With H1 0.3 the example gives 2*2*10.6*0.3 = 12.72.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*2*((" &
                wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" &
                wpf.H1.ToString(nf00) & ")"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*2*(" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.H1.ToString(nf00) & ") = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        '2.Body
        r += 1
        ws.Cells(r, 3).Value2 = "Dầm móng"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Beam formwork uses the height left over after the foot and the flange, Hd − H1 − H2,
            ' on both long sides.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*2*(" &
                wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*(" &
                wpf.Hd.ToString(nf00) & "-" & wpf.H1.ToString(nf00) & "-" & wpf.H2.ToString(nf00) & ")"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*2*" & GetBTLBP(wpf, nf00, "(", ")") & "*(" & wpf.Hd.ToString(nf00) & "-" & wpf.H1.ToString(nf00) & "-" & wpf.H2.ToString(nf00) & ") = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        '3.Column
        r += 1
        ws.Cells(r, 3).Value2 = "Cổ cột"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        r += 1
        ' Column-neck formwork = slc × 2 × (B + B) × (average Hdm − average Hd). This is the
        ' perimeter of a B by B section taken from the first record, times a height averaged over
        ' all records. With slc 4, B 0.2 and averages 1.5 and 0.5, it gives 4*2*0.4*1.0 = 3.2.
        ws.Cells(r, 5).Value2 = "=" & slc & "*2*(" &
            wpfs(0).B.ToString(nf00) & "+" & wpfs(0).B.ToString(nf00) & ")*(" &
            wpfs.Average(Function(x As MongBang) x.Hdm).ToString(nf00) & "-" &
            wpfs.Average(Function(x As MongBang) x.Hd).ToString(nf00) & ")"
        ws.Cells(r, 5).NumberFormat = culNF
        ' colVo holds this single row's value and is reused for the item 8 column neck.
        Dim colVo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
        vos.Add(colVo)

        ws.Cells(r, 5).Value2 = ""

        ws.Cells(r, 3).Value2 = slc & "*2*(" &
            wpfs(0).B.ToString(nf00) & "+" & wpfs(0).B.ToString(nf00) & ")*(" &
            wpfs.Average(Function(x As MongBang) x.Hdm).ToString(nf00) & "-" &
            wpfs.Average(Function(x As MongBang) x.Hd).ToString(nf00) & ") = " & colVo.ToString(nf0000)

        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ws.Cells(r, 1).Value2 = "7"
        ws.Cells(r, 2).Value2 = "AF.61120"
        ws.Cells(r, 3).Value2 = "Lắp dựng cốt thép móng Băng"
        ws.Cells(r, 4).Value2 = "kg"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        sr = r
        r += 1
        ' ExportCaukienThepMBs writes the rebar rows starting at r and returns the values that the
        ' header SUM adds up. The border range and item 8 are then placed from whatever r holds
        ' after the call.
        vos = ExportCaukienThepMBs(thepsan, ws, r)
        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ' This header uses culNF ("0.00#") instead of the "0.0###" format used by the other item
        ' totals.
        ws.Cells(sr, 5).NumberFormat = culNF

        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ' Unlike the other items, r is advanced after the border range is set, so item 8 starts
        ' one row below the last row covered by the rebar borders.
        r += 1
        ws.Cells(r, 1).Value2 = "8"
        ws.Cells(r, 2).Value2 = "AF.11212"
        ws.Cells(r, 3).Value2 = "Bê tông móng Băng sản xuất bằng máy trộn, đổ bằng thủ công, mác 200, đá 1x2"
        ws.Cells(r, 4).Value2 = "m3"
        ws.Cells(r, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ws.Cells(r, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

        cll0 = ws.Range(ws.Cells(r, 1), ws.Cells(r, header.Length))
        cll0.Font.Bold = True

        '1.Foot
        vos = New List(Of Double)
        sr = r

        r += 1
        ws.Cells(r, 3).Value2 = "Đế móng"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Foot concrete = Count × (BT + L + BP) × W × H1, so the example record gives
            ' 2*10.6*1.2*0.3 = 7.632.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*(" &
                wpf.GetBT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.GetBP.ToString(nf00) & ")*" &
                wpf.W.ToString(nf00) & "*" & wpf.H1.ToString(nf00)
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "*" & wpf.H1.ToString(nf00) & " = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        ' Overlap solids at the foot are deducted. Their total MassProperties.Volume is multiplied
        ' by 0.001 three times, i.e. by 1e-9, and added as a negative term, so 2,500,000,000 cubic
        ' units becomes −2.5. An empty list deducts 0.
        vos.Add(-intersections_bot.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001)

        r += 1
        ' The caption recomputes the same sum from the solids and shows it as text.
        ws.Cells(r, 3).Value2 = "Trừ giao: -" & (intersections_bot.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(nf0000)
        ws.Cells(r, 3).WrapText = True

        r += 1
        ws.Cells(r, 3).Value2 = "Cánh móng"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Flange volume uses the prismoid rule V = h/6 × (A1 + (a1 + a2)(b1 + b2) + A2), with
            ' h = H2, a bottom of (BT + L + BP) by W, a top of L by B, and the result times Count.
            ' With H2 0.2 and B 0.2 the example gives 2*0.2/6*(12.72 + 20.6*1.4 + 2) = 2.904.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*" & wpf.H2.ToString(nf00) & "/6*((" &
                wpf.BT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.BP.ToString(nf00) & ")*" &
                wpf.W.ToString(nf00) & "+((" &
                wpf.BT.ToString(nf00) & "+" & wpf.L.ToString(nf00) & "+" & wpf.BP.ToString(nf00) & ")+" &
                wpf.L.ToString(nf00) & ")*(" &
                wpf.W.ToString(nf00) & "+" & wpf.B.ToString(nf00) & ")+" &
                wpf.L.ToString(nf00) & "*" & wpf.B.ToString(nf00) & ")"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & wpf.H2.ToString(nf00) & "/6*(" & GetBTLBP(wpf, nf00, "(", ")") & "*" & wpf.W.ToString(nf00) & "+(" &
                GetBTLBP(wpf, nf00, "(", ")") & "+" & wpf.L.ToString(nf00) & ")*(" & wpf.W.ToString(nf00) & "+" & wpf.B.ToString(nf00) & ")+" &
                wpf.L.ToString(nf00) & "*" & wpf.B.ToString(nf00) & ") = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        r += 1
        ws.Cells(r, 3).Value2 = "Dầm móng"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        For ind As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(ind)

            r += 1
            ' Beam concrete = Count × L × B × (Hd − H1 − H2), the part that sits above the flange.
            ws.Cells(r, 5).Value2 = "=" & wpf.Count & "*" & wpf.L.ToString(nf00) & "*" & wpf.B.ToString(nf00) & "*(" &
                wpf.Hd.ToString(nf00) & "-" & wpf.H1.ToString(nf00) & "-" & wpf.H2.ToString(nf00) & ")"
            ws.Cells(r, 5).NumberFormat = culNF
            Dim vo As Double = CDouble(ws.Cells(r, 5).Value2, 0)
            vos.Add(vo)

            ws.Cells(r, 5).Value2 = ""

            ws.Cells(r, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & wpf.L.ToString(nf00) & "*" & wpf.B.ToString(nf00) & "*(" & wpf.Hd.ToString(nf00) & "-" & wpf.H1.ToString(nf00) & "-" & wpf.H2.ToString(nf00) & ") = " & vo.ToString(nf0000)
            ws.Cells(r, 3).WrapText = True
        Next

        r += 1
        ws.Cells(r, 3).Value2 = "Trừ giao: -" & (intersections_top.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(nf0000)
        ws.Cells(r, 3).WrapText = True
        ' Overlaps from intersections_top are deducted the same way as the foot deduction.
        vos.Add(-intersections_top.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001)

        r += 1
        ws.Cells(r, 3).Value2 = "Cổ cột"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).Font.Italic = True

        r += 1
        ' Column-neck concrete = slc × B × B × (average Hdm − average Hd), again with B taken from
        ' the first record. With slc 4, B 0.2 and a height of 1.0 it gives 0.16.
        ws.Cells(r, 5).Value2 = "=" & slc & "*" & wpfs(0).B.ToString(nf00) & "*" & wpfs(0).B.ToString(nf00) & "*(" &
            wpfs.Average(Function(x As MongBang) x.Hdm).ToString(nf00) & "-" &
            wpfs.Average(Function(x As MongBang) x.Hd).ToString(nf00) & ")"
        ws.Cells(r, 5).NumberFormat = culNF
        colVo = CDouble(ws.Cells(r, 5).Value2, 0)
        vos.Add(colVo)

        ws.Cells(r, 5).Value2 = ""

        ws.Cells(r, 3).Value2 = slc & "*" & wpfs(0).B.ToString(nf00) & "*" & wpfs(0).B.ToString(nf00) & "*(" &
            wpfs.Average(Function(x As MongBang) x.Hdm).ToString(nf00) & "-" &
            wpfs.Average(Function(x As MongBang) x.Hd).ToString(nf00) & ") = " & colVo.ToString(nf0000)

        ' The item 8 total sums the foot values, both negative deductions, and the flange, beam
        ' and neck values.
        ws.Cells(sr, 5).Value2 = "=sum(" & String.Join(",", vos.Select(Function(x) x.ToString(nf00))) & ")"
        ws.Cells(sr, 5).NumberFormat = "0.0###"

        r += 1
        cll0 = ws.Range(ws.Cells(sr, 1), ws.Cells(r, header.Length))
        ExportKLSanWPF.SetBorders(cll0)

        ' The font is applied to every cell of the sheet, including the rows written by
        ' ExportCaukienThepMBs.
        ws.Cells.Font.Name = "Times New Roman"

        ' Setup is undone in reverse order: separators, then thread culture, then alerts and
        ' screen updating.
        app.UseSystemSeparators = udSysSeparate
        System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        app.DisplayAlerts = True
        app.ScreenUpdating = True

    End Sub
End Module
End Namespace
