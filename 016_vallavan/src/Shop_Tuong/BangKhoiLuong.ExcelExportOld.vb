' Builds a quantity take-off workbook in a new Excel instance driven through late-bound COM:
' walls, then doors, then the module-level DsCotGanNhat columns, then a grand-total row. Row
' positions for each section are computed up front from the three list counts, so each later block
' writes only at rows derived from hRow, rBT, rCua and rTong. Most quantities are written as
' formulas built from millimetre terms and divided by 10^6 or 10^9, so the sheet shows m2 and m3
' and can be recalculated. The file is saved next to the drawing under a name that does not
' already exist, and Excel is left open and visible.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Namespace Shop_Tuong
Partial Public Module BangKhoiLuong
    ''' <summary>
    ''' Writes walls, doors and the module's DsCotGanNhat columns to a new workbook. Returns the
    ''' saved path, or "" with norlazoLoi set to the exception message.
    ''' </summary>
    Private Function XuatExcelCu(db As Database, dsT As List(Of KLTuongDong), dsC As List(Of KLCuaDong), ByRef norlazoLoi As String) As String
        norlazoLoi = ""

        Dim oExcel As Object = Nothing
        Dim dinhDangSo = "0.00"

        Dim ws As Object, i As Integer
        Dim hRow As Integer   ' dong tieu de cot
        Dim rBT As Integer    ' dong tong tuong
        Dim rCua As Integer   ' dong tong cua
        Dim rTong As Integer  ' dong tong cong

        '= THU MUC GOC BAN VE
        Dim thuMucGoc As String = ""
        ' Any exception while reading the drawing's file name is swallowed, leaving thuMucGoc
        ' empty so the fallback below applies.
        Try
            If db.Filename IsNot Nothing AndAlso db.Filename.Length > 0 Then
                thuMucGoc = IO.Path.GetDirectoryName(db.Filename)
            End If
        Catch
        End Try
        ' An unsaved drawing has no file name, so the workbook goes to the user's Documents folder
        ' instead.
        If thuMucGoc Is Nothing OrElse thuMucGoc.Length = 0 Then
            thuMucGoc = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        '= DUONG DAN FILE XUAT (KHONG HOI)
        Dim duongDanFileXuat As String = IO.Path.Combine(thuMucGoc, "BangTongHopKL.xlsx")
        ' Probes BangTongHopKL.xlsx, then BangTongHopKL_1.xlsx, _2 and so on until a name is free,
        ' so an existing file is never overwritten.
        Dim soTT = 1
        Do While File.Exists(duongDanFileXuat)
            duongDanFileXuat = IO.Path.Combine(thuMucGoc, "BangTongHopKL_" & soTT & ".xlsx")
            soTT += 1
        Loop

        Dim nT = dsT.Count
        Dim nC = dsC.Count
        Dim nCot = DsCotGanNhat.Count

        ' Fixed layout: title on row 2, two-row header on rows 4–5, then one header row per
        ' section followed by its data rows. Example nT=3, nC=2, nCot=1: wall header 6, walls 7–9,
        ' door header rBT=10, doors 11–12, structure header rCua=13, structure row 14, totals
        ' rTong=15. An empty list just leaves its header row with no rows under it.
        hRow = 6
        rBT = 7 + nT
        rCua = 8 + nT + nC
        rTong = 9 + nT + nC + nCot

        Try
            '= MO EXCEL & TAO WORKBOOK
            oExcel = CreateObject("Excel.Application")
            ' Turning alerts off lets the Merge calls on cells that already hold values and the
            ' SaveAs run without modal prompts.
            oExcel.DisplayAlerts = False

            Dim wb As Object = oExcel.Workbooks.Add()
            ws = wb.Worksheets(1)
            ws.Name = "Bang KL"

            '= TIEU DE
            ws.Cells(2, 1).Value = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
            ws.Range("A2:AE2").Merge()
            ' -4108 is Excel's xlCenter constant; -4131 below is xlLeft.
            ws.Range("A2:AE2").HorizontalAlignment = -4108
            ws.Range("A2").Font.Bold = True
            ws.Range("A2").Font.Size = 16

            '= HEADER 2 TANG
            Dim setTextLeft = Sub(addr As String, txt As String)
                                  Dim rA = ws.Range(addr)
                                  rA.Merge()
                                  rA.Value = txt
                                  If Not txt.StartsWith("=") Then
                                      rA.NumberFormat = "@"
                                  End If
                              End Sub
            ' setTextLeft merges the range, writes the text, and applies the "@" text format
            ' unless the text starts with "=", so header labels are never read as numbers.
            setTextLeft("A4:A5", "STT")
            setTextLeft("B4:B5", "Ký hiệu")
            setTextLeft("C4:C5", "Hình vẽ" & vbLf & "vật liệu")
            setTextLeft("D4:D5", "Tên vật liệu")
            setTextLeft("E4:E5", "KH VL")
            setTextLeft("F4:I4", "Tường (mm)")
            setTextLeft("J4:M4", "Trát (mm) — cao trát")
            setTextLeft("N4:T4", "Cửa (mm)")
            setTextLeft("U4:U5", "Trừ giao" & vbLf & "tường (m3)")
            setTextLeft("V4:V5", "Trừ giao" & vbLf & "trát (m2)")
            setTextLeft("W4:W5", "Xây" & vbLf & "(m3)")
            setTextLeft("X4:X5", "Trát trong" & vbLf & "(m2)")
            setTextLeft("Y4:Y5", "Trát ngoài" & vbLf & "(m2)")
            setTextLeft("Z4:AE4", "Cột / Trụ / Vách")

            ' Second header row for the structure block, columns Z (26) to AE (31).
            ws.Cells(5, 26).Value = "SL"
            ws.Cells(5, 27).Value = "Dài"
            ws.Cells(5, 28).Value = "Rộng"
            ws.Cells(5, 29).Value = "Cao"
            ws.Cells(5, 30).Value = "BT" & vbLf & "(m3)"
            ws.Cells(5, 31).Value = "Trát" & vbLf & "(m2)"
            Dim nhomTiepTheo As String() = New String() {
            "SL", "Dài", "Cao", "Dày", "Trái", "Phải", "Trên", "Dưới",
            "SL", "Cao bậu", "Rộng", "Cao cửa",
            "Trừ xây" & vbLf & "cửa (m3)", "Trừ trát" & vbLf & "cửa (m2)", "Cộng trát" & vbLf & "má (m2)"}
            ' The 15 labels land in columns F (6) through T (20), in array order.
            For iTiepTheo As Integer = 0 To nhomTiepTheo.Length - 1
                ws.Cells(5, 6 + iTiepTheo).Value = nhomTiepTheo(iTiepTheo)
            Next

            With ws.Range("A4:AE5")
                .Font.Bold = True
                .WrapText = True
                .HorizontalAlignment = -4108
                .VerticalAlignment = -4108
                .Interior.ColorIndex = 15
            End With
            ws.Rows("4:5").RowHeight = 26

            '= KHOI TUONG
            ws.Cells(hRow, 1).Value = "A"
            ws.Cells(hRow, 2).Value = "Tường"
            ' The section label is merged across B:Y, so it covers every wall and door column but
            ' not the structure columns Z:AE.
            ws.Range("B" & CStr(hRow) & ":Y" & CStr(hRow)).Merge()

            For i = 0 To nT - 1
                Dim rr = hRow + 1 + i
                Dim k = dsT(i)
                ws.Cells(rr, 1).Value = i + 1
                ws.Cells(rr, 2).Value = k.KyHieu
                ws.Cells(rr, 4).Value = k.TenVL
                ws.Cells(rr, 5).Value = k.KyHieuVL
                ws.Cells(rr, 6).Value = k.SoLuong
                ws.Cells(rr, 7).Value = Mm(k.Dai)
                ws.Cells(rr, 8).Value = Mm(k.Cao)
                ws.Cells(rr, 9).Value = Mm(k.Day)
                ' CaoTrat holds four plaster heights for columns J–M; zero or negative entries
                ' leave the cell blank.
                For j = 0 To 3
                    If k.CaoTrat(j) > 0 Then
                        ws.Cells(rr, 10 + j).Value = Mm(k.CaoTrat(j))
                    End If
                Next
                If k.SLCua > 0 Then
                    ws.Cells(rr, 14).Value = k.SLCua
                End If

                If k.XayCua.Count > 0 Then
                    Dim xayDsCua As New List(Of String)
                    For Each xc As Double() In k.XayCua
                        If xc(2) > 0.5 Then
                            xayDsCua.Add("2*(" & Inv0(xc(0)) & "+" & Inv0(xc(1)) & ")")
                        Else
                            xayDsCua.Add("(" & Inv0(xc(0)) & "+2*" & Inv0(xc(1)) & ")")
                        End If
                    Next
                    ws.Cells(rr, 20).Formula = "=(" & String.Join("+", xayDsCua.ToArray) & ")*I" & CStr(rr) & "/10^6"
                End If
                ' Each XayGiao entry is a product of three millimetre values; the sum /10^9 in
                ' column U is the intersection volume in m3.
                If k.XayGiao.Count > 0 Then
                    Dim xayDsGiao As New List(Of String)
                    For Each xg As Double() In k.XayGiao
                        xayDsGiao.Add(Inv0(xg(0)) & "*" & Inv0(xg(1)) & "*" & Inv0(xg(2)))
                    Next
                    ws.Cells(rr, 21).Formula = "=(" & String.Join("+", xayDsGiao.ToArray) & ")/10^9"
                End If

                ' Inner and outer intersection areas are combined into one sum, so column V holds
                ' a single total for both faces.
                Dim tratDs As New List(Of String)
                For Each tg As Double() In k.TratGiaoTrong
                    tratDs.Add(Inv0(tg(0)) & "*" & Inv0(tg(1)))
                Next
                For Each tg As Double() In k.TratGiaoNgoai
                    tratDs.Add(Inv0(tg(0)) & "*" & Inv0(tg(1)))
                Next

                If tratDs.Count > 0 Then
                    ws.Cells(rr, 22).Formula = "=(" & String.Join("+", tratDs.ToArray) & ")/10^6"
                End If

                ' Gross volume is SL*Dài*Cao*Dày/10^9. Example: 1 × 4000 × 3000 × 200 mm gives 2.4
                ' m3. The U deduction is appended only when column U actually received a formula.
                Dim congThucXay As String = "=F" & CStr(rr) & "*G" & CStr(rr) & "*H" & CStr(rr) & "*I" & CStr(rr) & "/10^9"
                If k.XayGiao.Count > 0 Then
                    congThucXay &= "-U" & CStr(rr)
                End If

                ws.Cells(rr, 23).Formula = congThucXay
                ' Inner and outer plaster formulas come from CongThucTrat, which receives the row
                ' number so it can refer to this row's cells.
                ws.Cells(rr, 24).Formula = CongThucTrat(k, rr, "Trong")
                ws.Cells(rr, 25).Formula = CongThucTrat(k, rr, "Ngoai")
            Next

            '= KHOI CUA
            ws.Cells(rBT, 1).Value = "B"
            ws.Cells(rBT, 2).Value = "Cửa"
            ws.Range("B" & CStr(rBT) & ":Y" & CStr(rBT)).Merge()

            ' Door rows use columns N–S only, the same columns the door labels occupy in the
            ' header.
            For i = 0 To nC - 1
                Dim rr = rBT + 1 + i
                Dim c = dsC(i)
                ws.Cells(rr, 1).Value = i + 1
                ws.Cells(rr, 2).Value = c.KyHieu
                ws.Cells(rr, 4).Value = c.TenLoai
                ws.Cells(rr, 5).Value = c.KyHieuLoai
                ws.Cells(rr, 14).Value = c.SoLuong
                ws.Cells(rr, 15).Value = Mm(c.CaoBau)
                ws.Cells(rr, 16).Value = Mm(c.Rong)
                ws.Cells(rr, 17).Value = Mm(c.CaoCua)
                ' TruXay terms are three-factor products summed /10^9 into R; TruTrat terms are
                ' two-factor products summed /10^6 into S.
                If c.TruXay.Count > 0 Then
                    Dim dsTX As New List(Of String)
                    For Each t As Double() In c.TruXay
                        dsTX.Add(Inv0(t(0)) & "*" & Inv0(t(1)) & "*" & Inv0(t(2)))
                    Next
                    ws.Cells(rr, 18).Formula = "=(" & String.Join("+", dsTX.ToArray) & ")/10^9"
                End If
                If c.TruTrat.Count > 0 Then
                    Dim dsTT As New List(Of String)
                    For Each t As Double() In c.TruTrat
                        dsTT.Add(Inv0(t(0)) & "*" & Inv0(t(1)))
                    Next
                    ws.Cells(rr, 19).Formula = "=(" & String.Join("+", dsTT.ToArray) & ")/10^6"
                End If
            Next

            '= KHOI KET CAU
            ws.Cells(rCua, 1).Value = "C"
            ws.Cells(rCua, 2).Value = "Cột / Trụ / Vách"
            ws.Range("B" & CStr(rCua) & ":AE" & CStr(rCua)).Merge()
            For i = 0 To nCot - 1
                Dim rr = rCua + 1 + i
                Dim k = DsCotGanNhat(i)

                ws.Cells(rr, 1).Value = i + 1
                ws.Cells(rr, 2).Value = k.KyHieu
                ws.Cells(rr, 4).Value = "Cột / Trụ / Vách"
                ws.Cells(rr, 26).Value = k.SoLuong
                ' Both plan dimensions are written only when RongX is positive; without it the
                ' volume falls back to the stored XayMm3 value.
                If k.RongX > 0 Then ws.Cells(rr, 27).Value = Mm(k.RongX)
                If k.RongX > 0 Then ws.Cells(rr, 28).Value = Mm(k.RongY)
                ws.Cells(rr, 29).Value = Mm(k.Cao)
                ' With dimensions present, AD is a live formula AA*AB*AC*Z/10^9; otherwise it is a
                ' fixed number converted from mm3 to m3.
                If k.RongX > 0 Then
                    ws.Cells(rr, 30).Formula = "=AA" & CStr(rr) & "*AB" & CStr(rr) & "*AC" & CStr(rr) & "*Z" & CStr(rr) & "/10^9"
                Else
                    ws.Cells(rr, 30).Value = k.XayMm3 / 1000000000
                End If

                ' Combined inner and outer plaster in m2. Values at or below 1e-6 are treated as
                ' zero and leave AE blank.
                Dim tMet3 = (k.TratTrongMm2 + k.TratNgoaiMm2) / 1000000
                If tMet3 > 0.000001 Then ws.Cells(rr, 31).Value = tMet3

                ' Structure deductions reuse the wall block's columns U and V, so the grand-total
                ' wall volume can subtract them.
                If k.TruXay.Count > 0 Then
                    Dim dsTX As New List(Of String)
                    For Each t As Double() In k.TruXay
                        dsTX.Add(Inv0(t(0)) & "*" & Inv0(t(1)) & "*" & Inv0(t(2)))
                    Next
                    ws.Cells(rr, 21).Formula = "=(" & String.Join("+", dsTX.ToArray) & ")/10^9"
                End If
                If k.TruTrat.Count > 0 Then
                    Dim dsTT As New List(Of String)
                    For Each t As Double() In k.TruTrat
                        dsTT.Add(Inv0(t(0)) & "*" & Inv0(t(1)))
                    Next
                    ws.Cells(rr, 22).Formula = "=(" & String.Join("+", dsTT.ToArray) & ")/10^6"
                End If

            Next

            '= CONG TONG
            ws.Cells(rTong, 1).Value = "CỘNG TỔNG"
            ' The label merges A:M, so totals can start at column N.
            ws.Range("A" & CStr(rTong) & ":M" & CStr(rTong)).Merge()

            '= CONG TONG CUA
            If nC > 0 Then
                ' Every SUM is guarded by its section count, because an empty section would give a
                ' reversed range such as N11:N10.
                ws.Cells(rTong, 14).Formula = "=SUM(N" & CStr(rBT + 1) & ":N" & CStr(rBT + nC) & ")"
            End If

            '= CONG TONG TUONG
            If nT > 0 Then
                Dim colHeaders = New String() {"T", "U", "V", "X", "Y"}
                For Each colHeader As String In colHeaders
                    ' Converts a single-letter column name to its number through its character
                    ' code. Example: "T" is 84, and 84 − 64 = 20. Only one-letter names work here.
                    Dim cH As Integer = System.Convert.ToInt32(System.Convert.ToChar(colHeader.Substring(0, 1))) - 64
                    ws.Cells(rTong, cH).Formula = "=SUM(" & colHeader & CStr(hRow + 1) & ":" & colHeader & CStr(hRow + nT) & ")"
                Next
                ' Net masonry volume is the wall total in W minus door deductions in R and minus
                ' structure deductions in U, each term added only when that section has rows.
                Dim congThucXay As String = "=SUM(W" & CStr(hRow + 1) & ":W" & CStr(hRow + nT) & ")"
                If nC > 0 Then
                    congThucXay &= "-SUM(R" & CStr(rBT + 1) & ":R" & CStr(rBT + nC) & ")"
                End If
                If nCot > 0 Then
                    congThucXay &= "-SUM(U" & CStr(rCua + 1) & ":U" & CStr(rCua + nCot) & ")"
                End If
                ws.Cells(rTong, 23).Formula = congThucXay
            End If

            '= CONG TONG CUA
            If nC > 0 Then
                ws.Cells(rTong, 18).Formula = "=SUM(R" & CStr(rBT + 1) & ":R" & CStr(rBT + nC) & ")"
                ws.Cells(rTong, 19).Formula = "=SUM(S" & CStr(rBT + 1) & ":S" & CStr(rBT + nC) & ")"
            End If

            '= CONG TONG KET CAU
            If nCot > 0 Then
                ws.Cells(rTong, 26).Formula = "=SUM(Z" & CStr(rCua + 1) & ":Z" & CStr(rCua + nCot) & ")"
                ws.Cells(rTong, 30).Formula = "=SUM(AD" & CStr(rCua + 1) & ":AD" & CStr(rCua + nCot) & ")"
                ws.Cells(rTong, 31).Formula = "=SUM(AE" & CStr(rCua + 1) & ":AE" & CStr(rCua + nCot) & ")"
            End If

            '= RONG COT
            Dim arrW = New Double() {5, 12, 11, 24, 7, 6, 10, 9, 8, 8, 8, 8, 8, 6, 9, 8, 9,
                                             11, 11, 11, 11, 11, 10, 11, 11, 6, 9, 9, 9, 10, 10}
            ' arrW has 31 widths, one for each column from A (1) to AE (31).
            For ic = 0 To 30
                ws.Columns(ic + 1).ColumnWidth = arrW(ic)
            Next

            '= FORMAT SO
            ws.Range("A6:AE" & CStr(rTong)).HorizontalAlignment = -4108
            ws.Range("B7:B" & CStr(rTong)).HorizontalAlignment = -4131 ' left
            ws.Range("D7:D" & CStr(rTong)).HorizontalAlignment = -4131
            ws.Range("B" & CStr(hRow)).HorizontalAlignment = -4131
            ws.Range("B" & CStr(rBT)).HorizontalAlignment = -4131

            ' Millimetre dimensions in F:Q and Z:AC show as whole numbers; m2 and m3 columns use
            ' dinhDangSo.
            ws.Range("F7:Q" & CStr(rTong)).NumberFormat = "0"
            ws.Range("R7:T" & CStr(rTong)).NumberFormat = dinhDangSo
            ws.Range("U7:Y" & CStr(rTong)).NumberFormat = dinhDangSo
            ws.Range("Z7:AC" & CStr(rTong)).NumberFormat = "0"
            ws.Range("AD7:AE" & CStr(rTong)).NumberFormat = dinhDangSo

            ' LineStyle 1 draws continuous borders over the whole table, including the header
            ' rows.
            ws.Range("A4:AE" & CStr(rTong)).Borders.LineStyle = 1

            '= MAU DONG HEADER TUONG, CUA, KET CAU, TONG
            With ws.Range("A" & CStr(hRow) & ":AE" & CStr(hRow))
                .Font.Bold = True
                .Interior.ColorIndex = 35
            End With
            With ws.Range("A" & CStr(rBT) & ":AE" & CStr(rBT))
                .Font.Bold = True
                .Interior.ColorIndex = 35
            End With
            With ws.Range("A" & CStr(rCua) & ":AE" & CStr(rCua))
                .Font.Bold = True
                .Interior.ColorIndex = 35
            End With
            With ws.Range("A" & CStr(rTong) & ":AE" & CStr(rTong))
                .Font.Bold = True
                .Interior.ColorIndex = 19
            End With

            '= SAVEAS NGAY, KHONG HOI
            wb.SaveAs(duongDanFileXuat, 51)  ' 51 = xlsx

            ' Excel is not quit, so the saved workbook stays open for the user and this COM
            ' instance remains running.
            oExcel.Visible = True
            Return duongDanFileXuat
        Catch ex As Exception
            norlazoLoi = ex.Message
            ' On failure Excel is still made visible when it was created, so any partly built
            ' workbook stays open; a failure here is ignored so the original message is kept.
            Try
                If oExcel IsNot Nothing Then oExcel.Visible = True
            Catch
            End Try
            Return ""
        End Try
    End Function
End Module
End Namespace
