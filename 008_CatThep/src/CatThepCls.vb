' Runs a bar-cutting analysis over an Excel workbook. CutbarAnalyze reads one diameter's bar rows
' from a result sheet and turns each into a BarDetail with a tolerance-reduced minimum length and
' a per-stock-bar count. It passes them to CutBarExts.CutbarAnalyze and writes the returned
' patterns below earlier ones, advancing the class-level cutIndex. ControlRemainSteel then scans
' the Result sheet's pattern table, copies rows whose offcut meets the per-diameter threshold to
' the Remain sheet, and totals stock-bar weight per diameter. Small helpers parse strings, find
' maxima, build column letters and draw table borders.
Option Explicit On
Imports Microsoft.Office.Interop.Excel
Imports CatThep.CutBarExts
Partial Public Class CatThepCls
    Public Sub CutBarMainControl()
        Call GetInitialData() : Call SortInputData()
    End Sub

    Private Sub CutbarAnalyze(sheetResult As Worksheet, barIndex As Long, curBarDiameter As Double)
        Dim BarCollect As New List(Of BarDetail)
        Dim BarStanding As BarDetail()
        ' Cell E1 holds the bar-row count; a zero or negative count leaves the sheet and cutIndex
        ' untouched.
        Dim maxNum As Long = sheetResult.Cells(1, 5).Value

        If maxNum <= 0 Then Exit Sub
        ' Only slots barIndex to maxNum-1 are filled below; the remaining slots stay Nothing.
        ReDim BarStanding(0 To maxNum)
        For k = barIndex To maxNum - 1
            BarStanding(k) = New BarDetail
            ' Index k maps to sheet row k+4, so index 0 reads row 4, under three header rows;
            ' columns C, D and E give mark, count and length.
            BarStanding(k).Mark = sheetResult.Cells(k + 3 + 1, 3).Value
            BarStanding(k).TotalNum = sheetResult.Cells(k + 3 + 1, 4).Value
            BarStanding(k).CurrentNum = sheetResult.Cells(k + 3 + 1, 4).Value
            BarStanding(k).Length = sheetResult.Cells(k + 3 + 1, 5).Value
            ' With Length 2.0, devLength 0.05 and maxLength 11.7, MinLength is 1.9 and MaxNum is
            ' Floor(6.157), which is 6.
            BarStanding(k).MinLength = BarStanding(k).Length * (1 - devLength)
            BarStanding(k).MaxNum = Math.Floor(maxLength / BarStanding(k).MinLength)
        Next

        BarCollect = CutBarExts.CutbarAnalyze(BarStanding)
        For Each BarRealize In BarCollect
            Dim Idx As Integer = BarCollect.IndexOf(BarRealize)
            ' Patterns fill columns G to K starting at row cutIndex+4, numbered from 1 in column
            ' H.
            sheetResult.Cells(cutIndex + Idx + 4, 7).Value = curBarDiameter
            sheetResult.Cells(cutIndex + Idx + 4, 8).Value = Idx + 1
            sheetResult.Cells(cutIndex + Idx + 4, 9).Value = BarRealize.Mark
            sheetResult.Cells(cutIndex + Idx + 4, 10).Value = BarRealize.TotalNum
            sheetResult.Cells(cutIndex + Idx + 4, 11).Value = BarRealize.Length
        Next

        ' Advancing cutIndex makes the next diameter's patterns start below these rows.
        cutIndex += BarCollect.Count
    End Sub

    Private Sub ControlRemainSteel(wb As ThisWorkbook)
        Dim remainStorage(0 To 15) As Double
        Dim numStorage(0 To 15) As Byte
        Dim weightStorage(0 To 15) As Double
        Dim localVal As Double
        Dim idx As Integer

        'Initialize
        For i As Integer = 0 To 14
            remainStorage(i) = wb.Sheets("Input").Cells(3, i + 1 + 8).Value
            numStorage(i) = wb.Sheets("Input").Cells(2, i + 1 + 8).Value
        Next i
        'Copy bars with a usable remainder from the Result sheet to the Remain sheet
        wb.Sheets("Remain").Activate
        wb.Sheets("Remain").Range("A4:E65536").Clear
        idx = 4
        Dim row As Integer = 0
        While Trim(wb.Sheets("Result").Cells(idx, 9).Value) <> ""
            For i As Integer = 0 To 14
                ' If no diameter matches column G, localVal keeps the previous row's threshold, or
                ' 0 on the first row.
                If wb.Sheets("Result").Cells(idx, 7).Value = numStorage(i) Then
                    localVal = remainStorage(i)
                    Exit For
                End If
            Next i
            ' The offcut is maxLength minus the pattern length in column K; for example, 11.7 -
            ' 10.5 = 1.2 is kept when the threshold is 1.0.
            If maxLength - wb.Sheets("Result").Cells(idx, 11).Value >= localVal Then
                row = row + 1
                ' Remain columns A to E get the serial number, diameter, pattern number, count and
                ' offcut.
                wb.Sheets("Remain").Cells(row + 3, 1).Value = row
                wb.Sheets("Remain").Cells(row + 3, 2).Value = wb.Sheets("Result").Cells(idx, 7).Value
                wb.Sheets("Remain").Cells(row + 3, 3).Value = wb.Sheets("Result").Cells(idx, 8).Value
                wb.Sheets("Remain").Cells(row + 3, 4).Value = wb.Sheets("Result").Cells(idx, 10).Value
                wb.Sheets("Remain").Cells(row + 3, 5).Value = maxLength - wb.Sheets("Result").Cells(idx, 11).Value
            End If
            idx = idx + 1
        End While

        With wb.Sheets("Remain")
            .Range($"E4:E{row + 3}").NumberFormat = "0.000"
            .Range($"A4:E{row + 3}").Select
            Call FormatInputTable(.Range($"A4:E{row + 3}"))
        End With
        'Calculate Total Remain Steel
        idx = 4
        While Trim(wb.Sheets("Result").Cells(idx, 9).Value) <> ""
            For i As Integer = 0 To 14
                If wb.Sheets("Result").Cells(idx, 7).Value = numStorage(i) Then
                    ' For a diameter in millimetres, d²π/4/1e6 gives m², and times 7850 gives kg
                    ' per metre; for d=10 this is about 0.617.
                    localVal = numStorage(i) ^ 2 * Math.PI / 4 / 1000000 * 7850
                    ' Multiplying by the count and maxLength gives the weight of all stock bars
                    ' used by the pattern.
                    localVal = wb.Sheets("Result").Cells(idx, 10).Value * maxLength * localVal
                    weightStorage(i) += localVal
                    Exit For
                End If
            Next i
            idx = idx + 1
        End While
        'Write steel weight information into Remain column
        For i As Integer = 0 To 14
            wb.Sheets("Remain").Cells(i + 3 + 1, 9).Value = weightStorage(i)
        Next i
    End Sub

    ''' <summary>
    ''' On a tie valB is returned, which equals valA anyway.
    ''' </summary>
    Public Function minValue(ByVal valA As Double, ByVal valB As Double) As Double
        minValue = valA : If minValue >= valB Then minValue = valB
    End Function

    Public Structure SumLength
        Dim Value As Double
        Dim Note As String
    End Structure

    Private Sub get_MaxResult(ByVal arrBar() As SumLength, arrCnt As Long)
        Dim i As Long
        Dim maxValue As Double
        ' Element 0 is ignored, and >= lets the last of equal maxima win; its Note goes to the
        ' class-level maxString.
        maxValue = arrBar(1).Value : maxString = arrBar(1).Note
        For i = 1 To arrCnt
            If arrBar(i).Value >= maxValue Then maxValue = arrBar(i).Value : maxString = arrBar(i).Note
        Next
    End Sub

    Private Sub get_NumBar(ByVal strGet As String)
        Dim i As Integer
        tmpNum = 0 : tmpBar = 0
        For i = 1 To Len(strGet)
            ' For "Bar12Num3" the marker is at 6, so Mid(s,4,2) = "12" gives tmpBar and Mid(s,9) =
            ' "3" gives tmpNum; without "Num" both stay 0.
            If Mid(strGet, i, 3) = "Num" Then
                tmpBar = Val(Mid(strGet, 4, i - 4))
                tmpNum = Val(Mid(strGet, i + 3))
                Exit Sub
            End If
        Next
    End Sub

    Private Function maxArray(ByVal arrFac() As Integer) As Integer
        Dim i As Integer
        ' Starting from 0 means an all-negative array returns 0.
        maxArray = 0
        For i = LBound(arrFac) To UBound(arrFac)
            If maxArray <= arrFac(i) Then maxArray = arrFac(i)
        Next
    End Function

    Private Function Num2Char(ByVal intNum As Integer) As String
        Num2Char = ""
        ' Builds spreadsheet column letters; 28 gives "B" with intNum 1, then "A", so "AB", while
        ' 26 gives "Z".
        While intNum > 26
            Num2Char = Chr(65 + (intNum - 1) Mod 26) & Num2Char
            intNum = (intNum - 1) \ 26
        End While
        Num2Char = Chr(64 + intNum) & Num2Char
    End Function

    ''' <summary>
    ''' Draws a thin outer border and a hairline inner grid, and removes any diagonals.
    ''' </summary>
    Private Sub FormatInputTable(ByVal Selection As Range)

        With Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = XlLineStyle.xlLineStyleNone
        End With

        With Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = XlLineStyle.xlLineStyleNone
        End With

        With Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With

        With Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With

        With Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With

        With Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With

        With Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlHairline
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With

        With Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlHairline
            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
        End With
    End Sub
End Class
