' Builds a foundation tie-beam quantity and cost-estimate sheet in Excel from a list of GiangMong
' members, the intersection solids of the footing bottom and top, a rebar description and a column
' count. The Export routine writes eight numbered work sections in a fixed order: machine digging,
' manual digging, backfill, lean-concrete formwork, lean concrete, footing formwork, rebar and
' footing concrete. Each section has a bold header row followed by one row per member. For every
' member the routine lets Excel evaluate a formula, reads the result back, and writes the
' expression and its value as text in column C. The header cell of the section then gets a sum of
' the collected values. Number formatting depends on the invariant culture and Excel separator
' settings, which are switched at the start and restored at the end.
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports CADApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Microsoft.Office.Interop
Namespace Mat_Bang_Dam
Partial Module ExportKLMBGM
    ''' <summary>
    ''' Each section follows the same pattern: bump the running STT counter x0, write the header
    ''' row, loop over wpfs, and then border the block from the header row r1 to the current row.
    ''' The shared xs1 list collects the per-row values for the header sum, and the row counter only
    ''' moves forward. wpfs must hold at least one item, because both column-neck rows read
    ''' wpfs.Item(0) and average over the list. slc multiplies only those column-neck rows.
    ''' </summary>
    Public Sub Export(wpfs As List(Of GiangMong), intersections_top As List(Of Solid3d), intersections_bot As List(Of Solid3d), thepsan As CauKienInfor, slc As Integer)
        ' When StartExcel gives back Nothing, the routine returns without touching any sheet or
        ' changing any culture setting.
        Dim xls As Excel.Application = Excels.StartExcel(True)
        If xls Is Nothing Then Return
        ' Alerts and screen redraw stay off while hundreds of cells are written. They are switched
        ' back on as the last two steps of the routine.
        xls.DisplayAlerts = False
        xls.ScreenUpdating = False
        xls.StandardFont = "Times New Roman"
        xls.StandardFontSize = 11
        Dim oMis As Object = System.Reflection.Missing.Value
        Dim wb As Excel.Workbook = xls.ActiveWorkbook
        ' All output goes to the first worksheet of whatever workbook is active in the Excel
        ' instance just obtained.
        Dim oSheet As Object = wb.Worksheets(1)
        Dim tlRg As Excel.Range
        tlRg = oSheet.Cells(1, 1)
        Dim r1n As String = tlRg.Address
        Dim cells_range = "A1:G1"
        Dim tille As String = "BẢNG KHỐI LƯỢNG DỰ TOÁN GIẰNG MÓNG"
        Dim headers As String() = ("STT" & vbTab & "Mã hiệu" & vbTab & "Nội dung công việc" & vbTab & "Đơn vị" & vbTab & "Khối lượng" & vbTab & "Đơn giá" & vbTab & "Thành tiền").Split({vbTab}, StringSplitOptions.None)

        ' The seven widths match the seven header columns; column C is the widest because it holds
        ' the long wrapped formula descriptions.
        Dim widths As List(Of Double) = New List(Of Double) From {5, 10, 60, 10, 12, 12, 12}
        ' Row 3 gets height 0, so the spacer between the title and the header row on 4 is hidden.
        Dim heights As List(Of Double) = New List(Of Double) From {30, 15, 0, 25}
        For i As Integer = 0 To widths.Count - 1
            oSheet.Columns(i + 1).ColumnWidth = widths.Item(i)
        Next
        For j As Integer = 0 To heights.Count - 1
            oSheet.Rows(j + 1).RowHeight = heights.Item(j)
        Next
        Dim rowNames As String() = (vbTab & vbTab & vbTab & vbTab & "Cấu kiện" & vbTab & "Số lượng" & vbTab & "Dài" & vbTab & "Rộng" & vbTab & "Cao" & vbTab & "Cộng" & vbTab & "Tổng" & vbTab & vbTab).Split({vbTab}, StringSplitOptions.None)

        Dim fm01 As String = "0.00#"
        Dim fm02 As String = "0.###"
        Dim fm03 As String = "0.####"
        ' The format string keeps the "." decimal point that NumberFormat expects.
        Dim f0 As String = fm01
        ' The user's separator setting is saved before being overridden, and it is put back near
        ' the end.
        Dim UseSysSep As Boolean = xls.UseSystemSeparators 'Số 'THẬP PHÂN' được phép dùng dấu chấm hoặc phẩy
        xls.UseSystemSeparators = False
        Dim oldCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Under the invariant culture, every ToString below produces "." as the decimal mark. This
        ' keeps the formula text and the sum lists unambiguous, because "," then appears only as
        ' the argument separator in sum(...).
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Princ("Export: NumberFormat=" & f0, "")
        Dim row As Integer = 1
        Dim col As Integer = 1
        Dim rg As Excel.Range
        Dim rgs As String
        oSheet.Cells(row, col).Value2 = tille

        ' The title is merged across A:G so it spans exactly the seven header columns.
        rg = oSheet.Range(oSheet.Cells(1, 1), oSheet.Cells(1, 7))
        rg.Font.Bold = True
        rg.Font.Size = 16
        rg.Merge()
        rg.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        row += 1
        row += 1
        row += 1

        rg = oSheet.Range(oSheet.Cells(4, 1), oSheet.Cells(4, 7))
        rg.Font.Bold = True
        rg.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        SetBorders(rg)
        For i As Integer = 0 To headers.Length - 1
            oSheet.Cells(row, col + i).Value2 = headers(i)
            oSheet.Cells(row, col + i).WrapText = True
        Next
        Dim x0 As Integer = 0
        Dim r0 As Integer = 0
        ' Row 4 is the header row, so the first section header lands on row 5.
        row = 4
        row += 1
        x0 += 1
        oSheet.Cells(row, 1 + r0).Value2 = x0
        oSheet.Cells(row, 2 + r0).Value2 = "AB.25112"
        oSheet.Cells(row, 3 + r0).Value2 = "Đào móng băng bằng máy đào (Bằng 80% KL đào)"
        oSheet.Cells(row, 4 + r0).Value2 = "m3"
        oSheet.Cells(row, 4 + r0).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4 + r0).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1 + r0), oSheet.Cells(row, headers.Length + r0))
        rg.Font.Bold = True
        ' The dig volume is split 20% by hand (k0) and 80% by machine (k1). The same per-member
        ' expression is reused with each factor in sections 1 and 2.
        Dim k0 As Double = 0.2
        Dim k1 As Double = 1 - k0
        Dim r1 As Integer = row
        ' This relative R1C1 total over the item rows below is replaced at row r1 by the
        ' literal-value sum once the loop has finished.
        oSheet.Cells(row, 5).Value2 = "=sum(r[1]c:r[" & wpfs.Count + 2 & "]c)"
        oSheet.Cells(row, 5).NumberFormat = "0.0###"
        Dim xs1 As New List(Of Double)
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' k1.ToString("0.0%") gives "80.0%", which Excel accepts as a percentage literal. For
            ' Count=2, Hdm=1.5, BT+L+BP=5 and W=1, the formula is 80.0%*2*1.5*(…)*1*1.3 = 15.6 m3.
            oSheet.Cells(row, 5).Value2 = "=" & k1.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*(" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "*1.3"
            oSheet.Cells(row, 5).NumberFormat = f0
            ' Excel evaluates the formula string just assigned, so reading Value2 back gets the
            ' computed number without repeating the arithmetic in .NET. The cell is then blanked,
            ' so column E shows only the section total on the header row.
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            ' The description text uses "0%" (giving "80%") and fm03, so the value shown here can
            ' carry one more decimal than the fm02-rounded value that goes into the header sum.
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & k1.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "*1.3 = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next

        xs1.Add(CDouble(oSheet.Cells(row, 5).Value2, 0))
        ' The header total is a sum of literal numbers, each rounded by fm02 to at most three
        ' decimals. For example, values 15.6 and 3.9 give "=sum(15.6,3.9)", so it does not depend
        ' on any cells that were blanked.
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"
        row += 1
        ' The border spans from the section header to one row past the last item, which leaves a
        ' blank bordered row inside each block.
        rg = oSheet.Range(oSheet.Cells(r1, 1 + r0), oSheet.Cells(row, headers.Length + r0))
        SetBorders(rg)
        row += 1
        x0 += 1
        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AB.11322"
        oSheet.Cells(row, 3).Value2 = "Đào móng băng bằng thủ công (Bằng 20% KL đào)"
        oSheet.Cells(row, 4).Value2 = "m3"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True

        xs1 = New List(Of Double)
        r1 = row
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            oSheet.Cells(row, 5).Value2 = "=" & k0.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*(" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "*1.3"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & k0.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "*1.3 = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"
        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)

        row += 1
        x0 += 1
        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AB.65110"
        oSheet.Cells(row, 3).Value2 = "Đắp đất bằng đầm đất cầm tay 70kg, độ chặt Y/C K = 0,85"
        oSheet.Cells(row, 4).Value2 = "m3"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True

        r1 = row
        xs1 = New List(Of Double)

        ' For backfill, 70% of the same dug volume is taken, because the 30% share k_daTc is left
        ' out. With the 80% example inputs, this gives 70.0%*19.5 = 13.65 m3.
        Dim k_daTc As Double = 0.3
        Dim k_daTG As Double = 1 - k_daTc
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            oSheet.Cells(row, 5).Value2 = "=" & k_daTG.ToString("0.0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*(" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "*1.3"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & k_daTG.ToString("0%") & "*" & wpf.Count & "*" & wpf.Hdm.ToString(fm02) & "*" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "*1.3 = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"

        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        '-----------------------------------------------------------------------------------------------
        row += 1
        x0 += 1
        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AB.81111"
        oSheet.Cells(row, 3).Value2 = "Ván khuôn cho bê tông lót giằng"
        oSheet.Cells(row, 4).Value2 = "m2"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True
        r1 = row

        xs1 = New List(Of Double)
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' Lean-concrete formwork is the perimeter 2*(length+W) times a 0.1 height. For
            ' Count=1, BT+L+BP=5 and W=1, the result is 1*2*(5+1)*0.1 = 1.2 m2.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*" & 2 & "*((" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")+" & wpf.W.ToString(fm02) & ")*0.1"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & 2 & "*(" & GetBTLBP(wpf, fm02, "(", ")") & "+" & wpf.W.ToString(fm02) & ")*0.1 = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"

        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        '-----------------------------------------------------------------------------------------------
        row += 1
        x0 += 1
        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AB.11111"
        oSheet.Cells(row, 3).Value2 = "Bê tông lót móng Băng sản xuất bằng máy trộn, đổ bằng thủ công, M100, đá 4x6"
        oSheet.Cells(row, 4).Value2 = "m3"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True

        r1 = row
        xs1 = New List(Of Double)
        oSheet.Cells(row, 5).Value2 = "=sum(r[1]c:r[" & wpfs.Count + 2 & "]c)"
        oSheet.Cells(row, 5).NumberFormat = "0.0###"
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' For example, Count=2 with a length of 5 and W=0.8 gives 2*(5*0.8*0.1) = 0.8 m3.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*((" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "*0.1)"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*(" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "*0.1) = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"
        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        row += 1
        x0 += 1

        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AB.81111"
        oSheet.Cells(row, 3).Value2 = "Ván khuôn móng Băng"
        oSheet.Cells(row, 4).Value2 = "m2"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True

        r1 = row
        xs1 = New List(Of Double)
        ' Section 6 has three italic sub-label rows (footing base, tie beam, column neck). All
        ' three subsections feed the same xs1 list, so the header total covers all of them.
        row += 1
        oSheet.Cells(row, 3).Value2 = "Đế móng"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' Footing-base formwork covers both long sides: 2*length*H1 per member. For Count=1,
            ' length 5 and H1=0.3, this gives 3 m2.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*2*((" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.H1.ToString(fm02) & ")"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*2*(" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.H1.ToString(fm02) & ") = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        row += 1
        oSheet.Cells(row, 3).Value2 = "Dầm móng"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' Tie-beam formwork height is what remains of Hd after the base H1 and the sloped
            ' flange H2. With Hd=0.8, H1=0.3 and H2=0.2, each side is 0.3 high.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*2*(" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*(" & wpf.Hd.ToString(fm02) & "-" & wpf.H1.ToString(fm02) & "-" & wpf.H2.ToString(fm02) & ")"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*2*" & GetBTLBP(wpf, fm02, "(", ")") & "*(" & wpf.Hd.ToString(fm02) & "-" & wpf.H1.ToString(fm02) & "-" & wpf.H2.ToString(fm02) & ") = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        row += 1
        oSheet.Cells(row, 3).Value2 = "Cổ cột"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True

        row += 1
        ' The column-neck formwork uses the B of the first member as both sides of a square
        ' section, and the neck height is the average Hdm minus the average Hd over all members.
        ' An empty wpfs makes this line throw.
        oSheet.Cells(row, 5).Value2 = "=" & slc & "*2*(" & wpfs.Item(0).B.ToString(fm02) & "+" & wpfs.Item(0).B.ToString(fm02) & ")*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm02) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm02) & ")"
        oSheet.Cells(row, 5).NumberFormat = f0
        Dim val2 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
        xs1.Add(val2)
        oSheet.Cells(row, 5).Value2 = ""
        ' Unlike the per-member rows, this description has no member name prefix, because the row
        ' covers all slc columns together.
        oSheet.Cells(row, 3).Value2 = slc & "*2*(" & wpfs.Item(0).B.ToString(fm02) & "+" & wpfs.Item(0).B.ToString(fm02) & ")*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm02) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm02) & ") = " & val2.ToString(fm03)

        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"
        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        row += 1
        x0 += 1

        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AF.61120"
        oSheet.Cells(row, 3).Value2 = "Lắp dựng cốt thép móng Băng"
        oSheet.Cells(row, 4).Value2 = "kg"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True

        r1 = row
        row += 1
        ' The rebar rows are written by ExportCaukienThepGMs starting at row. Its returned values
        ' become the terms of the header sum, and the border uses row as it stands after the call.
        xs1 = ExportCaukienThepGMs(thepsan, oSheet, row)
        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        ' This total uses f0 rather than "0.0###", unlike the other section headers.
        oSheet.Cells(r1, 5).NumberFormat = f0
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        row += 1
        x0 += 1

        oSheet.Cells(row, 1).Value2 = x0
        oSheet.Cells(row, 2).Value2 = "AF.11212"
        oSheet.Cells(row, 3).Value2 = "Bê tông móng Băng sản xuất bằng máy trộn, đổ bằng thủ công, mác 200, đá 1x2"
        oSheet.Cells(row, 4).Value2 = "m3"
        oSheet.Cells(row, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oSheet.Cells(row, 4).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(oSheet.Cells(row, 1), oSheet.Cells(row, headers.Length))
        rg.Font.Bold = True
        xs1 = New List(Of Double)
        r1 = row

        row += 1
        oSheet.Cells(row, 3).Value2 = "Đế móng"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True

        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*(" & wpf.GetBT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.GetBP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "*" & wpf.H1.ToString(fm02)
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "*" & wpf.H1.ToString(fm02) & " = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        ' Solid volumes are scaled by 0.001 per axis, so 2,000,000,000 cubic drawing units become
        ' 2 in the sum. The total is added as a negative term, so the overlap is deducted from the
        ' concrete total.
        xs1.Add(-intersections_bot.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001)
        row += 1
        ' The deduction row is text only. Its value enters the total solely through the negative
        ' term already added to xs1.
        oSheet.Cells(row, 3).Value2 = "Trừ giao: -" & (intersections_bot.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(fm03)
        oSheet.Cells(row, 3).WrapText = True

        row += 1
        oSheet.Cells(row, 3).Value2 = "Cánh móng"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' The flange uses the prismoid rule H2/6*(bottom area + (sum of lengths)*(sum of
            ' widths) + top area), with a bottom of (BT+L+BP)×W and a top of L×B. For H2=0.3,
            ' BT+L+BP=5, W=1, L=4 and B=0.3, this gives 0.05*(5+11.7+1.2) = 0.895 m3.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*" & wpf.H2.ToString(fm02) & "/6*((" & wpf.BT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.BP.ToString(fm02) & ")*" & wpf.W.ToString(fm02) & "+((" & wpf.BT.ToString(fm02) & "+" & wpf.L.ToString(fm02) & "+" & wpf.BP.ToString(fm02) & ")+" & wpf.L.ToString(fm02) & ")*(" & wpf.W.ToString(fm02) & "+" & wpf.B.ToString(fm02) & ")+" & wpf.L.ToString(fm02) & "*" & wpf.B.ToString(fm02) & ")"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & wpf.H2.ToString(fm02) & "/6*(" & GetBTLBP(wpf, fm02, "(", ")") & "*" & wpf.W.ToString(fm02) & "+(" & GetBTLBP(wpf, fm02, "(", ")") & "+" & wpf.L.ToString(fm02) & ")*(" & wpf.W.ToString(fm02) & "+" & wpf.B.ToString(fm02) & ")+" & wpf.L.ToString(fm02) & "*" & wpf.B.ToString(fm02) & ") = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        row += 1
        oSheet.Cells(row, 3).Value2 = "Dầm móng"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf As GiangMong = wpfs.Item(i)
            row += 1
            ' Beam concrete uses only the clear length L, with width B and the same remaining
            ' height Hd-H1-H2 used by the beam formwork.
            oSheet.Cells(row, 5).Value2 = "=" & wpf.Count & "*" & wpf.L.ToString(fm02) & "*" & wpf.B.ToString(fm02) & "*(" & wpf.Hd.ToString(fm02) & "-" & wpf.H1.ToString(fm02) & "-" & wpf.H2.ToString(fm02) & ")"
            oSheet.Cells(row, 5).NumberFormat = f0
            Dim val0 As Double = CDouble(oSheet.Cells(row, 5).Value2, 0)
            xs1.Add(val0)
            oSheet.Cells(row, 5).Value2 = ""
            oSheet.Cells(row, 3).Value2 = wpf.Name & ": " & wpf.Count & "*" & wpf.L.ToString(fm02) & "*" & wpf.B.ToString(fm02) & "*(" & wpf.Hd.ToString(fm02) & "-" & wpf.H1.ToString(fm02) & "-" & wpf.H2.ToString(fm02) & ") = " & val0.ToString(fm03)
            oSheet.Cells(row, 3).WrapText = True
        Next
        row += 1
        oSheet.Cells(row, 3).Value2 = "Trừ giao: -" & (intersections_top.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001).ToString(fm03)
        oSheet.Cells(row, 3).WrapText = True
        ' The top-intersection volume is deducted in the same way as the bottom one, after the
        ' beam rows.
        xs1.Add(-intersections_top.Sum(Function(x) x.MassProperties.Volume) * 0.001 * 0.001 * 0.001)

        row += 1
        oSheet.Cells(row, 3).Value2 = "Cổ cột"
        oSheet.Cells(row, 3).Font.Bold = True
        oSheet.Cells(row, 3).Font.Italic = True

        row += 1
        ' The neck concrete is slc square prisms of side B (taken from the first member) and the
        ' same averaged height as the neck formwork row.
        oSheet.Cells(row, 5).Value2 = "=" & slc & "*" & wpfs.Item(0).B.ToString(fm02) & "*" & wpfs.Item(0).B.ToString(fm02) & "*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm02) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm02) & ")"
        oSheet.Cells(row, 5).NumberFormat = f0
        val2 = CDouble(oSheet.Cells(row, 5).Value2, 0)
        xs1.Add(val2)
        oSheet.Cells(row, 5).Value2 = ""
        oSheet.Cells(row, 3).Value2 = slc & "*" & wpfs.Item(0).B.ToString(fm02) & "*" & wpfs.Item(0).B.ToString(fm02) & "*(" & wpfs.Average(Function(x) x.Hdm).ToString(fm02) & "-" & wpfs.Average(Function(x) x.Hd).ToString(fm02) & ") = " & val2.ToString(fm03)

        oSheet.Cells(r1, 5).Value2 = "=sum(" & String.Join(",", xs1.Select(Function(x) x.ToString(fm02))) & ")"
        oSheet.Cells(r1, 5).NumberFormat = "0.0###"
        row += 1
        rg = oSheet.Range(oSheet.Cells(r1, 1), oSheet.Cells(row, headers.Length))
        SetBorders(rg)
        ' The font is applied to every cell at the end, so cells written with other fonts also
        ' come out in Times New Roman.
        oSheet.Cells.Font.Name = "Times New Roman"
        ' The separator mode and thread culture are restored only here, after every section has
        ' been written.
        xls.UseSystemSeparators = UseSysSep
        System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        xls.DisplayAlerts = True
        xls.ScreenUpdating = True

    End Sub

End Module
End Namespace
