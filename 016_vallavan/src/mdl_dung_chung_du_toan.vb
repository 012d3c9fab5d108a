' Exports the rows of a DataGridView into a new Excel workbook through COM automation, using one
' of three layouts. Each routine attaches to a running Excel or starts one, writes every grid cell
' into the first worksheet row by row from A1, then borders and formats a fixed block of columns
' and bolds row 1 as the header. Screen updating and alerts stay off from the start of writing
' until the end of formatting, and Excel is made visible only at the end. Only the dated 260725
' variant adds formulas, which build per-row measurement text in column C and sum it into group
' rows. The Excel Interop import is compiled only when the nc4 symbol is defined.
Imports System.Windows.Forms
#If nc4 Then
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
#End If
Imports sxcad.Draws

Module mdl_dung_chung_du_toan
    '********Xuat_tl_excel_New251224*************
    Public Sub Xuat_tl_excel_New251224(ByVal DataGRV As DataGridView)
        Dim OLE As String = "Excel.Application"
        ' An empty grid returns before any Excel instance is looked up or created.
        If DataGRV.Rows.Count = 0 Then Exit Sub
        Dim objXLType As Type = sxCAD.Marshal2.GetTypeFromProgID(OLE, True)
        Dim objXL As Excel.Application = Nothing
        ' If attaching to a running Excel throws, the Catch starts a new instance from the ProgID
        ' type instead, so the export works whether or not Excel is already open.
        Try
            ' Get an existing instance   
            objXL = sxCAD.Marshal2.GetActiveObject(OLE)
        Catch
            ' Create a new instance of Excel   
            objXL = DirectCast(Activator.CreateInstance(objXLType, True), Excel.Application)
        End Try

        ' Reached only if neither attaching nor creating gave an Excel object; the routine then
        ' stops with a message and writes nothing.
        If objXL Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        Else
            ' Turning off redraw and alerts while the cells are written one COM call at a time
            ' keeps the export from repainting on every write; both are turned back on before the
            ' workbook is shown.
            objXL.ScreenUpdating = False
            objXL.DisplayAlerts = False

            Dim missVal As Object = System.Reflection.Missing.Value
            Dim objWB As Excel.Workbook = objXL.Workbooks.Add(missVal)

            Dim objWS As Excel.Worksheet = Nothing
            objWS = CType(objWB.Worksheets(1), Excel.Worksheet)
            Dim mcount, count As Integer
            count = 1
            Dim row As DataGridViewRow
            Dim Krow As DataGridViewCell
            ' Grid row n goes to sheet row n, so the grid's first row becomes the header row that
            ' is bolded later.
            For Each row In DataGRV.Rows
                mcount = 1
                For Each Krow In row.Cells
                    ' Interlocked.Increment returns the new mcount and is evaluated before mcount
                    ' - 1, so Min yields the old value: with mcount = 1 the cell goes to column 1
                    ' and mcount becomes 2. Null cell values are written as empty strings.
                    objWS.Cells(count, System.Math.Min(System.Threading.Interlocked.Increment(mcount), mcount - 1)).Value2() = If(Krow.Value Is Nothing, "", Krow.Value)
                Next
                count += 1
            Next

            Dim CRTable As Excel.Range
            ' Borders and widths cover exactly columns A to L down to the last written row; cells
            ' past column L are written but left unformatted.
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(DataGRV.Rows.Count, 12))
            Call Draws.BorderAll(CRTable)

            CRTable.Columns(1).ColumnWidth = 8    'A
            CRTable.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(2).ColumnWidth = 10
            CRTable.Columns(2).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(2).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(3).AutoFit
            ' Column C is auto-fitted to its text, then widened by 5 and capped at 100: an autofit
            ' of 40 gives 45, one of 98 gives 100. Wrap text then lets long descriptions grow the
            ' row height at the next Rows.AutoFit.
            CRTable.Columns(3).ColumnWidth = Math.Min(100, CRTable.Columns(3).ColumnWidth + 5)
            CRTable.Columns(3).Cells.WrapText = True
            CRTable.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(4).ColumnWidth = 15    'D
            CRTable.Columns(4).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(4).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(5).ColumnWidth = 15
            CRTable.Columns(5).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(6).ColumnWidth = 15
            CRTable.Columns(6).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(7).ColumnWidth = 15
            CRTable.Columns(7).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(8).ColumnWidth = 20
            CRTable.Columns(8).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(9).ColumnWidth = 10
            CRTable.Columns(9).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(10).ColumnWidth = 10
            CRTable.Columns(10).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(11).ColumnWidth = 10
            CRTable.Columns(11).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(12).ColumnWidth = 10
            CRTable.Columns(12).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            ' Row heights are fitted only after the widths and wrapping are set, so wrapped text
            ' in column C gets its full height.
            CRTable.Rows.AutoFit
            ' The range is re-pointed at A1:L1 so only the header row is bolded and centred.
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(1, 12))
            CRTable.Cells.Font.Bold = True
            CRTable.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            ' Redraw and alerts are restored before Visible, so the user sees the finished sheet
            ' and later Excel prompts behave normally.
            objXL.ScreenUpdating = True
            objXL.DisplayAlerts = True
            objXL.Visible = True
        End If
    End Sub
    '********Xuat_tl_excel_New260725*************
    Public Sub Xuat_tl_excel_New260725(ByVal DataGRV As DataGridView)
        Dim OLE As String = "Excel.Application"
        If DataGRV.Rows.Count = 0 Then Exit Sub
        Dim objXLType As Type = sxCAD.Marshal2.GetTypeFromProgID(OLE, True)
        Dim objXL As Excel.Application = Nothing
        Try
            ' Get an existing instance   
            objXL = sxCAD.Marshal2.GetActiveObject(OLE)
        Catch
            ' Create a new instance of Excel   
            objXL = DirectCast(Activator.CreateInstance(objXLType, True), Excel.Application)
        End Try

        If objXL Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        Else
            objXL.ScreenUpdating = False
            objXL.DisplayAlerts = False

            Dim missVal As Object = System.Reflection.Missing.Value
            Dim objWB As Excel.Workbook = objXL.Workbooks.Add(missVal)

            Dim objWS As Excel.Worksheet = Nothing
            objWS = CType(objWB.Worksheets(1), Excel.Worksheet)
            Dim mcount, count As Integer
            count = 1

            Dim row As DataGridViewRow
            Dim Krow As DataGridViewCell
            For Each row In DataGRV.Rows
                mcount = 1
                ' A row with text in its second cell (sheet column B) starts a new group; other
                ' rows are detail rows under the last group start above them.
                Dim isNewVolume As Boolean = Not String.IsNullOrEmpty(row.Cells(1).Value?.ToString)
                For Each Krow In row.Cells
                    ' Column C of every detail row after row 1 gets a formula instead of the grid
                    ' value; row 1 and group-start rows keep the value from the grid.
                    If mcount = 3 AndAlso count > 1 AndAlso Not isNewVolume Then
                        objWS.Cells(count, mcount).Formula =
    ($"=H{count} & "": "" & " &
      $"IF(I{count}<>"""", I{count}&""*"", """") & " &
      $"IF(J{count}<>"""", J{count}&""*"", """") & " &
      $"IF(K{count}<>"""", K{count}&""*"", """") & " &
      $"IF(L{count}<>"""", L{count}, """") & "" = "" & ROUND(" &
      $"IF(I{count}<>"""", I{count}, 1)*" &
      $"IF(J{count}<>"""", J{count}, 1)*" &
      $"IF(K{count}<>"""", K{count}, 1)*" &
      $"IF(L{count}<>"""", L{count}, 1),2)")
                    Else
                        objWS.Cells(count, mcount).Value2() = If(Krow.Value Is Nothing, "", Krow.Value)
                    End If
                    mcount += 1
                Next
                count += 1
            Next

            ' Gộp các hàng dưới thành một hàng đại diện
            Dim startRows As New List(Of Integer)
            ' Grid index i is sheet row i + 1, so startRows holds 1-based sheet rows whose column
            ' B is not empty, in ascending order.
            For i = 0 To DataGRV.Rows.Count - 1
                If Not String.IsNullOrEmpty(DataGRV.Rows(i).Cells(1).Value?.ToString) Then
                    startRows.Add(i + 1) ' Dòng chứa tiêu đề nhóm
                End If
            Next

            For i = 0 To startRows.Count - 1
                Dim groupStart As Integer = startRows(i)
                ' A group runs from its start row to the row before the next start, and the last
                ' group runs to the final row. Example: 10 rows with starts 2 and 6 give groups
                ' 2..5 and 6..10.
                Dim groupEnd As Integer = If(i + 1 < startRows.Count, startRows(i + 1) - 1, DataGRV.Rows.Count)

                ' A start row followed directly by another start, or the last row being a start,
                ' has no detail rows and gets no formulas in E or G.
                If groupEnd > groupStart Then
                    ' For each detail row in the group, the text after the first "=" in column C
                    ' is trimmed and converted with VALUE, with failures counted as 0, and
                    ' SUMPRODUCT adds them. Example: C3 ends in "= 3" and C4 in "= 2.5", so the
                    ' group row gets 5.5 in column E.
                    Dim formulaCT = $"=SUMPRODUCT(IFERROR(VALUE(TRIM(RIGHT(C{groupStart + 1}:C{groupEnd}, LEN(C{groupStart + 1}:C{groupEnd}) - FIND(""="", C{groupStart + 1}:C{groupEnd})))), 0))"
                    ' FormulaArray accepts at most 255 characters, so longer formulas fall back to
                    ' an ordinary Formula assignment; the length grows with the digit count of the
                    ' row numbers.
                    If formulaCT.Length <= 255 Then
                        objWS.Cells(groupStart, 5).FormulaArray = formulaCT
                    Else
                        objWS.Cells(groupStart, 5).Formula = formulaCT
                    End If

                    ' Column G of the group row becomes E times F, so it follows the summed
                    ' quantity in E.
                    objWS.Cells(groupStart, 7).Formula = $"=E{groupStart}*F{groupStart}"
                End If
            Next


            Dim CRTable As Excel.Range
            ' The formatting block below matches the first routine: columns A to L, with the same
            ' widths, alignment and header styling.
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(DataGRV.Rows.Count, 12))
            Draws.BorderAll(CRTable)

            CRTable.Columns(1).ColumnWidth = 8    'A
            CRTable.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(2).ColumnWidth = 10    'Cột B
            CRTable.Columns(2).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(2).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(3).AutoFit
            ' Column C is widened by 5 after autofit and capped at 100, the same as in the first
            ' routine; here it also holds the formula texts from detail rows.
            CRTable.Columns(3).ColumnWidth = Math.Min(100, CRTable.Columns(3).ColumnWidth + 5)
            CRTable.Columns(3).Cells.WrapText = True
            CRTable.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(4).ColumnWidth = 15    'Cột D
            CRTable.Columns(4).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(4).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(5).ColumnWidth = 15    'Cột E
            CRTable.Columns(5).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(6).ColumnWidth = 15    'Cột F
            CRTable.Columns(6).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(7).ColumnWidth = 15    'Cột G
            CRTable.Columns(7).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(8).ColumnWidth = 20    'Cột H
            CRTable.Columns(8).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(9).ColumnWidth = 10    'Cột I
            CRTable.Columns(9).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(10).ColumnWidth = 10
            CRTable.Columns(10).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(11).ColumnWidth = 10
            CRTable.Columns(11).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(12).ColumnWidth = 10
            CRTable.Columns(12).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            CRTable.Rows.AutoFit
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(1, 12))
            CRTable.Cells.Font.Bold = True
            CRTable.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            objXL.ScreenUpdating = True
            objXL.DisplayAlerts = True
            objXL.Visible = True
        End If
    End Sub
    '********Xuat_tl_excel_ok*************
    Public Sub Xuat_tl_excel_ok(ByVal DataGRV As DataGridView)
        Dim OLE As String = "Excel.Application"
        ' Apart from the six-column layout below, the connection and cell-writing steps follow the
        ' first routine.
        If DataGRV.Rows.Count = 0 Then Exit Sub
        Dim objXLType As Type = sxCAD.Marshal2.GetTypeFromProgID(OLE, True)
        Dim objXL As Excel.Application = Nothing
        Try
            ' Get an existing instance   
            objXL = sxCAD.Marshal2.GetActiveObject(OLE)
        Catch
            ' Create a new instance of Excel   
            objXL = DirectCast(Activator.CreateInstance(objXLType, True), Excel.Application)
        End Try

        If objXL Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        Else
            objXL.ScreenUpdating = False
            objXL.DisplayAlerts = False

            Dim missVal As Object = System.Reflection.Missing.Value
            Dim objWB As Excel.Workbook = objXL.Workbooks.Add(missVal)

            Dim objWS As Excel.Worksheet = Nothing
            objWS = CType(objWB.Worksheets(1), Excel.Worksheet)
            Dim mcount, count As Integer
            count = 1
            Dim row As DataGridViewRow
            Dim Krow As DataGridViewCell
            For Each row In DataGRV.Rows
                mcount = 1
                For Each Krow In row.Cells
                    ' The Min and Interlocked.Increment pair writes each cell to the current
                    ' column and then advances mcount by one, so cell k of a row lands in column
                    ' k.
                    objWS.Cells(count, System.Math.Min(System.Threading.Interlocked.Increment(mcount), mcount - 1)).Value2() = If(Krow.Value Is Nothing, "", Krow.Value)
                Next
                count += 1
            Next

            Dim CRTable As Excel.Range
            ' Borders and formatting cover only columns A to F; any grid columns beyond the sixth
            ' are written but get no borders.
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(DataGRV.Rows.Count, 6))
            Call Draws.BorderAll(CRTable)

            CRTable.Columns(1).ColumnWidth = 10    'A
            CRTable.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(2).AutoFit
            ' In this layout column B is the auto-fitted, wrapped one: its width is autofit plus
            ' 5, capped at 100.
            CRTable.Columns(2).ColumnWidth = Math.Min(100, CRTable.Columns(2).ColumnWidth + 5)
            CRTable.Columns(2).Cells.WrapText = True
            CRTable.Columns(3).ColumnWidth = 15
            CRTable.Columns(3).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            CRTable.Columns(4).ColumnWidth = 15
            CRTable.Columns(5).ColumnWidth = 15
            CRTable.Columns(6).ColumnWidth = 15
            ' Row heights are fitted after column B wraps, so multi-line entries in B show fully.
            CRTable.Rows.AutoFit
            ' Header styling is limited to A1:F1 to match the six-column table.
            CRTable = objWS.Range(objWS.Cells(1, 1), objWS.Cells(1, 6))
            CRTable.Cells.Font.Bold = True
            CRTable.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            CRTable.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            objXL.ScreenUpdating = True
            objXL.DisplayAlerts = True
            objXL.Visible = True
        End If
    End Sub
End Module
