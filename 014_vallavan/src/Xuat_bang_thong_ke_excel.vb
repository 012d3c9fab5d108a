' A modal form that reads block references picked in the AutoCAD drawing into a seven-column grid,
' then sends that grid to a new Excel workbook or to the clipboard. The A2E_VALLAVAN command opens
' the form and blocks until it closes. The selection button must run first: it fills the grid
' Data_BTK, which both export buttons read, and both do nothing while the grid is empty. The
' picture handlers at the end share one saved size to grow and restore whichever picture is under
' the mouse.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Data.OleDb
Imports System.Linq
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
''' <summary>
''' The form is its own command host, so the command method makes a separate instance to show
''' instead of using the one AutoCAD creates for the command.
''' </summary>
Public Class Xuat_bang_thong_ke_excel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only one saved size is kept for all four pictures, which works because the mouse can be over
    ''' only one of them at a time.
    ''' </summary>
    Private initialSize As Size ' Kích thước ban đầu của Form

    ''' <summary>
    ''' Shared, so it keeps the tab-joined rows of the last selection across form instances.
    ''' </summary>
    Private Shared Rows As New List(Of String)
    ''' <summary>
    ''' Excel's COM ProgID, used to attach to or start Excel.
    ''' </summary>
    Shared _xlClassId As String = "Excel.Application"
    ''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''
    <CommandMethod("A2E_VALLAVAN", CommandFlags.UsePickSet)> _
    Public Sub Xuat_bang_thong_ke_ra_excel()
        Dim frm As New Xuat_bang_thong_ke_excel
        ' ShowModalDialog blocks until the form closes, so the message below prints only
        ' afterwards.
        ShowModalDialog(frm)
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
        Exit Sub
    End Sub

    Private Sub btn_chon_BTK_Click(sender As Object, e As EventArgs) Handles btn_chon_BTK.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' DXF group code 0 filters on entity type, and "*INSERT" keeps the selection to block
        ' references.
        Dim getSelection As PromptSelectionResult = ed.GetSelection(New SelectionFilter({New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "*INSERT")}))
        ' On cancel or an empty pick the grid keeps its earlier contents.
        If getSelection.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim BTK_vallavan As New List(Of List(Of String))
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim curSpace As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            'find BTK
            Dim listBTK_vallaVan As New List(Of Block_xuat_BTK)
            For Each item As SelectedObject In getSelection.Value
                ' The selection filter only lets block references through, so this cast is
                ' expected to succeed.
                Dim blkRef As BlockReference = TryCast(trans.GetObject(item.ObjectId, OpenMode.ForRead), BlockReference)
                ' Each wrapper is built while the transaction is still open, since it is given the
                ' transaction.
                Dim new_BTK As New Block_xuat_BTK(blkRef, trans)
                listBTK_vallaVan.Add(new_BTK)
            Next
            Dim row_dataBTK As New List(Of List(Of String))
            Dim tong_trong_luong As Double = 0
            ' Sorting on negative Y lists blocks from the top of the drawing down, e.g. Y=100
            ' comes before Y=50.
            For Each btk_cad In listBTK_vallaVan.OrderBy(Function(x) -x.BlockReference.Position.Y)
                Dim listrows As New List(Of String)
                ' These seven values, in this order, fix the column order of the grid, the
                ' clipboard text and the Excel sheet.
                listrows.Add(btk_cad.STT)
                listrows.Add(btk_cad.DuongKinh)
                listrows.Add(btk_cad.ChieuDai)
                listrows.Add(btk_cad.OneCK)
                listrows.Add(btk_cad.ToanBo)
                listrows.Add(btk_cad.TongChieuDai)
                listrows.Add(btk_cad.TrongLuong)
                row_dataBTK.Add(listrows)

                ' Weights that fail to parse are skipped, so with weights "1.5", "abc" and "2" the
                ' total comes to 3.5.
                Dim trong_luong As Double = 0
                If Double.TryParse(btk_cad.TrongLuong, trong_luong) Then
                    tong_trong_luong += trong_luong
                End If
            Next

            BTK_vallavan.AddRange(row_dataBTK)

            ' The data is already copied into plain strings, so the grid is filled after the
            ' transaction ends.
            trans.Commit()
        End Using
        '''''''''
        Data_BTK.Rows.Clear()

        '1. Lấy tất cả cac hang de dán vào WinForm
        Rows = New List(Of String)
        ' Each row goes to Rows as one tab-separated line and to the grid as seven cells.
        For Each row In BTK_vallavan
            Rows.Add(String.Join(vbTab, row.ToArray))
            Data_BTK.Rows.Add(row.ToArray)
        Next
        '''''''''''
        'test nghiem
        For Each row In BTK_vallavan
            ' Echoes every row to the command line, tab-separated, so the output can be checked
            ' against the grid.
            ed.WriteMessage(vbLf & String.Join(vbTab, row.ToArray))
        Next
    End Sub

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        If Data_BTK.Rows.Count = 0 Then Exit Sub
        ' Passing True makes this throw if Excel's ProgID is not registered, before the Nothing
        ' check further down is reached.
        Dim xlClassType As Type = Type.GetTypeFromProgID(_xlClassId, True)
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' GetActiveObject reuses an Excel that is already running and throws if none is, so
            ' the Catch starts a new instance.
            xlApp = CType(Marshal.GetActiveObject(_xlClassId), Microsoft.Office.Interop.Excel.Application)
        Catch
            xlApp = CType(Activator.CreateInstance(xlClassType, True), Microsoft.Office.Interop.Excel.Application)
        End Try

        If xlApp Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Return
        End If

        ' Redraws and prompts are turned off for the cell-by-cell writes and turned back on at the
        ' end.
        xlApp.ScreenUpdating = False
        xlApp.DisplayAlerts = False

        Dim xlCellLast As Object = System.Reflection.Missing.Value
        ' Passing Missing adds a default blank workbook, and its first sheet gets the data.
        Dim xlBk As Microsoft.Office.Interop.Excel.Workbook = xlApp.Workbooks.Add(xlCellLast)
        Dim xlSht As Microsoft.Office.Interop.Excel.Worksheet = CType(xlBk.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)

        Dim oRowIndex As Integer = 1
        For Each row As DataGridViewRow In Data_BTK.Rows
            Dim oColumnIndex As Integer = 1
            For Each cell As DataGridViewCell In row.Cells
                ' Interlocked.Increment raises the index and returns the new value, and the second
                ' argument is read after that, so the cell goes in the old column: with the index
                ' at 1, Min(2, 1) writes column 1 and leaves the index at 2. Empty cells are
                ' written as "".
                xlSht.Cells(oRowIndex, Math.Min(System.Threading.Interlocked.Increment(oColumnIndex), oColumnIndex - 1)).Value2 = If(cell.Value Is Nothing, "", cell.Value)
            Next
            oRowIndex += 1
        Next

        ' The range covers every grid row and the seven columns, e.g. 12 rows give A1:G12, so it
        ' matches the seven values built per row.
        Dim RangeFillAll As Microsoft.Office.Interop.Excel.Range = xlSht.Range(xlSht.Cells(1, 1), xlSht.Cells(Data_BTK.Rows.Count, 7))
        BorderAll(RangeFillAll)
        'Turge width Excel
        RangeFillAll.Columns(1).ColumnWidth = 5
        RangeFillAll.Columns(1).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(1).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter

        RangeFillAll.Columns(2).ColumnWidth = 10
        RangeFillAll.Columns(2).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(2).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        RangeFillAll.Columns(3).ColumnWidth = 15
        RangeFillAll.Columns(3).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(3).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        RangeFillAll.Columns(4).ColumnWidth = 10
        RangeFillAll.Columns(4).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(4).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        RangeFillAll.Columns(5).ColumnWidth = 10
        RangeFillAll.Columns(5).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(5).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        RangeFillAll.Columns(6).ColumnWidth = 15
        RangeFillAll.Columns(6).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(6).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter

        RangeFillAll.Columns(7).ColumnWidth = 15
        RangeFillAll.Columns(7).Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Columns(7).Cells.VerticalAlignment = XlVAlign.xlVAlignCenter

        ''''''''''''''''''''''''''''
        ' AutoFit row và column
        RangeFillAll.Rows.AutoFit()

        ' Re-points the range at the first row, A1:G1, to center it once more.
        RangeFillAll = xlSht.Range(xlSht.Cells(1, 1), xlSht.Cells(1, 7))
        RangeFillAll.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        RangeFillAll.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter

        xlApp.ScreenUpdating = True
        xlApp.DisplayAlerts = True
        ' The workbook is shown but not saved, so the user decides where to keep it.
        xlApp.Visible = True

    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        ' Clipboard text is only built when the grid has rows.
        If Data_BTK.Rows.Count = 0 Then Exit Sub
        'Copy dữ liệu trong DataGrid ra Clipboard
        Dim BangTienLuong As New List(Of String)
        For Each row As DataGridViewRow In Data_BTK.Rows
            Dim listrows As New List(Of String)
            For Each cell As DataGridViewCell In row.Cells
                ' A cell with no value becomes an empty string, so later values stay in their
                ' columns after the tab join.
                listrows.Add(If(cell.Value Is Nothing, "", cell.Value.ToString))
            Next
            BangTienLuong.Add(String.Join(vbTab, listrows))
        Next

        ' Tabs between cells and line feeds between rows let Excel split a paste into the same
        ' seven-column layout.
        Clipboard.SetText(String.Join(vbLf, BangTienLuong))
        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

    Private Sub btn_autocad_Click(sender As Object, e As EventArgs) Handles btn_autocad.Click
        ' Delegates to View_AutoCAD.
        View_AutoCAD()
    End Sub

#Region "KẾT NỐI ONLINE VÀ MẠNG XÃ HỘI, TUTORIAL, PHONG THUỶ"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Kết nối Online và mạng xã hội, tutorial.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Hands the value of link_WB to the shell through Process.Start; the next three handlers
        ' do the same with their own link fields.
        System.Diagnostics.Process.Start(link_WB)
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' The size is saved before growing, so leaving the picture restores it exactly.
        initialSize = pic_vallaVan.Size
        ' Adds 10% to each side, rounded by CInt, e.g. 40x40 becomes 44x44.
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Restores the size saved when the mouse entered.
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Same grow step as the first picture, saving into the shared field first.
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Restores the size saved when the mouse entered this picture.
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Same grow step, saving this picture's size first.
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Restores the saved size.
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Same grow step, saving this picture's size first.
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Restores the saved size.
        Pic_facebook.Size = initialSize
    End Sub
#End Region

End Class
