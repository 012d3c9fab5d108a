' Copies the rows of a WinForms DataGridView into a new Excel workbook through COM interop, then
' formats it and shows Excel to the user. It reuses a running Excel instance or starts a new one.
' Cells are written row by row and column by column. Formatting then assumes a six-column table
' whose first row is the header.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports System
Imports Microsoft.Office.Interop
Imports System.Threading
Imports System.Windows.Forms
Module mdl_dung_chung_du_toan

    Public Sub Xuat_tl_excel_ok(ByVal DataGRV As DataGridView)
        Dim xlsName = "Excel.Application"
        ' An empty grid returns before Excel is touched at all.
        If DataGRV.Rows.Count = 0 Then Exit Sub
        Dim xlsType As Type = System.Type.GetTypeFromProgID(xlsName, True)
        Dim xls As Excel.Application = Nothing

        Try
            ' GetActiveObject throws when no Excel instance is running, so the Catch starts a new
            ' one instead.
            xls = DirectCast(System.Runtime.InteropServices.Marshal.GetActiveObject(xlsName), Excel.Application)
        Catch ex As System.Exception
            xls = DirectCast(Activator.CreateInstance(xlsType, True), Excel.Application)
        End Try
        If xls Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Return
        End If

        ' Screen updates and alerts stay off during the cell writes and are turned back on at the
        ' end.
        xls.ScreenUpdating = False
        xls.DisplayAlerts = False

        Dim temp As Object = System.Reflection.Missing.Value
        Dim workbook As Excel.Workbook = xls.Workbooks.Add(temp)
        Dim ws As Excel.Worksheet = CType(workbook.Worksheets(1), Excel.Worksheet)

        Dim i = 1
        For Each dr As DataGridViewRow In DataGRV.Rows
            Dim j = 1
            For Each dc As DataGridViewCell In dr.Cells
                ' Increment returns the new j, and j-1 then reads the old value. For j=1 this
                ' gives Min(2,1)=1, so each cell takes the next column starting at 1. Null cell
                ' values are written as empty strings.
                ws.Cells(i, Math.Min(Interlocked.Increment(j), j - 1)).Value2 = If(dc.Value Is Nothing, "", dc.Value)
            Next
            i += 1
        Next

        ' The range covers the grid's row count but always exactly six columns, whatever the
        ' grid's column count.
        Dim rg = ws.Range(ws.Cells(1, 1), ws.Cells(DataGRV.Rows.Count, 6))

        Draws.BorderAll(rg)

        rg.Columns(1).ColumnWidth = 10
        rg.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rg.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        rg.Columns(2).AutoFit()
        ' Autofit first, then add 5 of padding, capped at a width of 100.
        rg.Columns(2).ColumnWidth = Math.Min(100, rg.Columns(2).ColumnWidth + 5)
        rg.Columns(2).Cells.WrapText = True

        rg.Columns(3).ColumnWidth = 15
        rg.Columns(3).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rg.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        rg.Columns(4).ColumnWidth = 15
        rg.Columns(5).ColumnWidth = 15
        rg.Columns(6).ColumnWidth = 15

        rg.Rows.AutoFit()

        'Style
        rg = ws.Range(ws.Cells(1, 1), ws.Cells(1, 6))
        rg.Cells.Font.Bold = True
        rg.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        xls.ScreenUpdating = True
        xls.DisplayAlerts = True
        ' The workbook is left open and unsaved for the user.
        xls.Visible = True

    End Sub

End Module
