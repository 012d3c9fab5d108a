' Moves the quantity table in the Data123 grid out to Excel in one of two ways: it writes each
' cell through COM interop, or it copies tab-separated text to the clipboard. It also draws a
' two-point polyline that carries sixteen quantity values as extended data, and it runs OVERKILL
' over the whole drawing. The Excel export reuses a running Excel instance when one exists and
' otherwise creates a new one. Its formatting assumes four columns, with row 1 as the header row.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Private Sub btn_chen_mot_cot_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub btnChen_nhieu_cot_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Runs the command-line form of OVERKILL on the active document, selecting everything with
    ''' _ALL; the two empty responses accept the command's defaults. It then prints a message to the
    ''' command line.
    ''' </summary>
    Public Shared Sub customOverKill1()
        Dim doc As Document
        doc = Core.Application.DocumentManager.MdiActiveDocument
        mdl_command_khung.CommandOld(doc.Editor, "._-OVERKILL", "_ALL", "", "")
        doc.Editor.WriteMessage(vbLf & "sxCAD - support.example chúc bạn làm việc hiệu quả !")
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited, then hands the URL to the shell, which opens it in the
        ' default handler.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=VIDEO_ID")
    End Sub

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Xuat_tl_excel()
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        ' With an empty grid it returns early, so the clipboard is left untouched.
        If Data123.Rows.Count = 0 Then Return

        Dim lines As New List(Of String)()

        For Each row As DataGridViewRow In Data123.Rows
            Dim cellsData As New List(Of String)()
            For Each cell As DataGridViewCell In row.Cells
                ' A Nothing cell becomes an empty string, so later cells in that row stay in their
                ' own columns.
                cellsData.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next
            lines.Add(String.Join(vbTab, cellsData))
        Next

        ' Tabs between cells and line feeds between rows are how Excel splits pasted text into
        ' columns and rows.
        Clipboard.SetText(String.Join(vbLf, lines))
        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub
    Public Sub Xuat_tl_excel()
        If Data123.Rows.Count = 0 Then Return
        ' Passing False makes this return Nothing when the ProgID is not registered, so the check
        ' after the Try covers that case.
        Dim xlType As Type = Type.GetTypeFromProgID(_xlClassId, False)
        ' Dimension variables 
        Dim xlapp As Excel.Application = Nothing
        ' GetActiveObject throws when no Excel instance is running; the Catch then starts a new
        ' instance if the ProgID resolved.
        Try
            xlapp = DirectCast(GetActiveObject(_xlClassId), Excel.Application)
        Catch ex As Exception
            ' Không Excel đang chạy, nên sử dụng một mới. 
            If xlType IsNot Nothing Then xlapp = DirectCast(Activator.CreateInstance(xlType, True), Excel.Application)
        End Try
        If xlapp Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Return
        End If
        ' Screen updating and alerts are switched off while cells are written one at a time, and
        ' both are restored at the end.
        xlapp.ScreenUpdating = False
        xlapp.DisplayAlerts = False
        Dim missing As Object = System.Reflection.Missing.Value
        Dim xlWb As Excel.Workbook = xlapp.Workbooks.Add(missing)
        Dim xlWs As Excel.Worksheet = DirectCast(xlWb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
        Dim row As Integer = 1
        For Each dtrow As DataGridViewRow In Data123.Rows
            Dim col As Integer = 1
            For Each dc As DataGridViewCell In dtrow.Cells
                ' Excel cells are 1-based, so grid row 0, column 0 lands in cell (1,1); Nothing is
                ' written as an empty string.
                xlWs.Cells(row, col).Value2 = If(dc.Value Is Nothing, "", dc.Value)
                col += 1
            Next
            row += 1
        Next

        ' Only columns 1 to 4 of the data rows are formatted; any extra grid columns are written
        ' but left as they are.
        Dim rng As Excel.Range = xlWs.Range(xlWs.Cells(1, 1), xlWs.Cells(Data123.Rows.Count, 4))
        Call Draws.BorderAll(rng)
        rng.Columns(1).ColumnWidth = 10
        rng.Columns(1).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rng.Columns(1).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        rng.Columns(2).AutoFit()
        ' The width is AutoFit plus 5, capped at 100. For example, an AutoFit width of 30 gives
        ' 35, while 120 gives 100 and the text then wraps.
        rng.Columns(2).ColumnWidth = Min(100, rng.Columns(2).ColumnWidth + 5)
        rng.Columns(2).Cells.WrapText = True


        rng.Columns(3).ColumnWidth = 15
        rng.Columns(3).Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rng.Columns(3).Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        rng.Columns(4).ColumnWidth = 15


        ' Rows are auto-fitted after wrapping is turned on, so rows with wrapped text in column 2
        ' grow taller.
        rng.Rows.AutoFit()

        ' Row 1 is treated as the header row: bold and centred.
        rng = xlWs.Range(xlWs.Cells(1, 1), xlWs.Cells(1, 4))
        rng.Cells.Font.Bold = True
        rng.Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rng.Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        xlapp.ScreenUpdating = True
        xlapp.DisplayAlerts = True
        ' The workbook is left open and visible for the user; nothing is saved.
        xlapp.Visible = True
    End Sub
    Public Sub Add_PL_Xdata_KL_MBKC(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x0 As Integer, y0 As Integer, Soluong_san As Double, Lx_san As Double, Ly_san As Double, H_san As Double, sl_dam_y As Double, L_dam_y As Double, B_dam_y As Double, H_dam_y As Double, sl_dam_x As Double, L_dam_x As Double, B_dam_x As Double, H_dam_x As Double, Soluong_cot As Double, H_cot As Double, X_cot As Double, Y_cot As Double)
        Dim acPoly As Polyline = New Polyline()

        If acPoly Is Nothing Then
            Return
        End If

        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using gent As Transaction = db.TransactionManager.StartTransaction()
            Dim blockTable As BlockTableRecord
            ' The entity goes into the current space, which is model space or paper space,
            ' whichever is active.
            blockTable = TryCast(gent.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' Each endpoint is offset by (x0, y0). For example, x1=0, y1=0 with x0=100, y0=50
            ' places the vertex at (100,50).
            acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)

            acPoly.Layer = "LA.KHAC"
            acPoly.ColorIndex = 252

            blockTable.AppendEntity(acPoly)
            gent.AddNewlyCreatedDBObject(acPoly, True)

            ' The sixteen values are stored in the parameter order, so any code that reads this
            ' xdata must use the same order.
            Xdatas.AddXdata(acPoly,
                     mdl_mbkc.APP_XDATA_KLMBKC,
                     Soluong_san, Lx_san, Ly_san, H_san,
                    sl_dam_y, L_dam_y, B_dam_y, H_dam_y,
                    sl_dam_x, L_dam_x, B_dam_x, H_dam_x,
                     Soluong_cot, H_cot, X_cot, Y_cot)
            ' Without Commit, disposing the transaction aborts it and the polyline is discarded.
            gent.Commit()
        End Using
    End Sub
    Private Sub btn_layKL_Click(sender As Object, e As EventArgs) Handles btn_layKL.Click
        ' The notice points to the newer command, but the older quantity pickup still runs after
        ' it.
        MsgBox("Hiện đã có tính năng mới xuất toàn bộ khối lượng cột, dầm, sàn - Bạn dùng lệnh XTL_SXCAD để sử dụng")

        Lay_Khoi_luong_MBKC()
    End Sub


End Class
