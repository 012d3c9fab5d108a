' Part of the form's event handling, covering the export of the Data123 grid to a new Excel
' workbook and the drawing of a tagged polyline in the current AutoCAD drawing. The export writes
' every grid row into a worksheet one cell per column, then formats the first four columns and
' bolds the first row. The drawing routine opens one transaction, appends a two-vertex polyline to
' the current space, attaches sixteen numeric values as extended data and commits. Other buttons
' either delegate to methods defined elsewhere in the class or only show a message.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

#Region "formload"
    Private Sub btn_chen_mot_cot_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub btnChen_nhieu_cot_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Only writes one line to the active document's command line; it changes nothing in the
    ''' drawing.
    ''' </summary>
    Public Shared Sub customOverKill1()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        acDoc.Editor.WriteMessage(vbLf & "sxCAD - tools.example chúc bạn làm việc hiệu quả !")
    End Sub
#End Region

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marking the link visited before starting the process keeps its colour changed even if
        ' the browser launch throws.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://videos.example/playlist?list=tutorials")
    End Sub

#Region "xuat Excel"

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Xuat_tl_excel()
    End Sub
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        ' This handler performs no copy; it always ends after the information box.
        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
        Exit Sub
    End Sub


    Public Sub Xuat_tl_excel()
        ' An empty grid leaves Excel untouched, so no blank workbook is opened.
        If Data123.Rows.Count = 0 Then Return

        Dim xlType As System.Type = System.Type.GetTypeFromProgID(_xlClassId, False)
        Dim app As Excel.Application = Nothing
        Try
            ' A running Excel instance is reused first; only if attaching throws is a new one
            ' created, and only when the ProgID resolved to a type.
            app = Marshal.GetActiveObject(_xlClassId)
        Catch
            If xlType IsNot Nothing Then app = Activator.CreateInstance(xlType, True)
        End Try

        If app Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
        Else
            ' Screen updates and alerts stay off while cells are written, and are restored at the
            ' end before the window is shown.
            app.ScreenUpdating = False
            app.DisplayAlerts = False

            Dim missing As Object = System.Reflection.Missing.Value
            ' Add A New Workbook...
            Dim workbook As Excel.Workbook = app.Workbooks.Add(missing)
            ' Add A New Worksheet...
            Dim worksheet As Excel.Worksheet = workbook.Worksheets(1)

            Dim i As Integer = 1
            For Each row As DataGridViewRow In Data123.Rows
                Dim s As Integer = 1
                For Each cell As DataGridViewCell In row.Cells
                    ' Increment returns the new s while s - 1 is read afterwards, so the column is
                    ' the old s: with s = 1, Increment gives 2, s - 1 gives 1 and Min picks 1; the
                    ' next cell gets 2. Null cells become empty text.
                    worksheet.Cells(i, Math.Min(System.Threading.Interlocked.Increment(s), s - 1)).Value2 = If(cell.Value Is Nothing, "", cell.Value)
                Next
                System.Threading.Interlocked.Increment(i)
            Next

            ' Set the border and text alignment properties...
            Dim range As Excel.Range = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(Data123.Rows.Count, 4))
            Draws.BorderAll(range)
            range.Columns(1).ColumnWidth = 10
            range.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            range.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            range.Columns(2).AutoFit()
            ' AutoFit first, then add 5 with a cap of 100: a fitted width of 30 becomes 35, one of
            ' 98 becomes 100.
            range.Columns(2).ColumnWidth = Math.Min(100, range.Columns(2).ColumnWidth + 5)
            range.Columns(2).Cells.WrapText = True

            range.Columns(3).ColumnWidth = 15
            range.Columns(3).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            range.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            range.Columns(4).ColumnWidth = 15
            range.Rows.AutoFit()

            ' Row 1 is formatted as the header.
            range = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(1, 4))
            range.Cells.Font.Bold = True
            range.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            range.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            app.ScreenUpdating = True
            app.DisplayAlerts = True
            app.Visible = True
        End If
    End Sub

#End Region


#Region "Ve Poliline"

    Public Sub Add_PL_Xdata_KL_MBKC(x1%, y1%, x2%, y2%, x0%, y0%, ByVal Soluong_san As Double, Lx_san As Double, Ly_san As Double, H_san As Double, sl_dam_y As Double, L_dam_y As Double, B_dam_y As Double, H_dam_y As Double, sl_dam_x As Double, L_dam_x As Double, B_dam_x As Double, H_dam_x As Double, Soluong_cot As Double, H_cot As Double, X_cot As Double, Y_cot As Double)

        Dim myPolyline As New Polyline
        If myPolyline Is Nothing Then Exit Sub
        Dim currentDb As Database = HostApplicationServices.WorkingDatabase
        Using actrans As Transaction = currentDb.TransactionManager.StartTransaction
            Dim btrec As BlockTableRecord = TryCast(actrans.GetObject(currentDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Both vertices are offset by the same base point, e.g. x1 = 0 with x0 = 100 gives x =
            ' 100.
            myPolyline.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            myPolyline.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)


            myPolyline.Layer = "LA.KHAC"
            myPolyline.ColorIndex = 252

            ' The entity is appended and registered with the transaction before the extended data
            ' is attached and the transaction is committed.
            btrec.AppendEntity(myPolyline)
            actrans.AddNewlyCreatedDBObject(myPolyline, True)

            ' The sixteen values are stored in parameter order, so any code reading this extended
            ' data back must use the same order.
            Xdatas.AddXdata(myPolyline, APP_XDATA_KLMBKC, New Object() {Soluong_san, Lx_san, Ly_san, H_san, sl_dam_y, L_dam_y, B_dam_y, H_dam_y, sl_dam_x, L_dam_x, B_dam_x, H_dam_x, Soluong_cot, H_cot, X_cot, Y_cot})

            actrans.Commit()
        End Using

    End Sub

#End Region

#Region "button lay kl mbk"
    Private Sub btn_layKL_Click(sender As Object, e As EventArgs) Handles btn_layKL.Click
        ' The quantity lookup is done entirely by Lay_Khoi_luong_MBKC.
        Lay_Khoi_luong_MBKC()
    End Sub
#End Region
End Class
