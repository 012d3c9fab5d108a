' Implements an AutoCAD command that opens a modal form for building a summary table from selected
' block references and sending it to Excel. The selection button wraps each picked block in
' Block_xuat_BTK, sorts them top to bottom by insertion Y, and turns seven of its string fields
' into one row of the grid Data_BTK. The grid is then the only source for both outputs: a
' formatted sheet written through Excel COM interop, or tab-separated text put on the clipboard.
' Picture boxes grow on hover and shrink back through the shared initialSize field.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class Xuat_bang_thong_ke_excel
    ''' <summary>
    ''' ProgID used both to look up a running Excel instance and to create a new one.
    ''' </summary>
    Private Shared _xlClassId As String = "Excel.Application"
    ''' <summary>
    ''' Shared by all four picture boxes: each MouseEnter overwrites it and each MouseLeave restores
    ''' from it, so this works as long as enter and leave events come in pairs.
    ''' </summary>
    Dim initialSize As Size
    ''' <summary>
    ''' Shared across form instances and replaced on every selection with one tab-joined string per
    ''' grid row.
    ''' </summary>
    Shared Rows As New List(Of String)
<Autodesk.AutoCAD.Runtime.CommandMethod("A2E_VALLAVAN", Autodesk.AutoCAD.Runtime.CommandFlags.UsePickSet)>
    Public Sub Xuat_bang_thong_ke_ra_excel()

        ' ShowModalDialog blocks until the form closes, so the closing message is printed only
        ' after the dialog is dismissed.
        Dim ui As New Xuat_bang_thong_ke_excel()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ui)
        Dim ed As Editor
        ed = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub
    Private Sub btn_chon_BTK_Click(sender As Object, e As EventArgs) Handles btn_chon_BTK.Click
        Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed1 As Editor = doc1.Editor
        Dim SSKanWall_BTK As PromptSelectionResult
        ' The wildcard matches any entity type name ending in INSERT, so only block insert
        ' entities can be picked.
        SSKanWall_BTK = ed1.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*INSERT")}))


        ' A cancelled or failed selection returns here and leaves the grid's current contents
        ' untouched.
        If Not SSKanWall_BTK.Status = PromptStatus.OK Then Return
        'chọn đối tượng Block
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim allRows As New List(Of List(Of String))

        Using ts1 As Transaction = db.TransactionManager.StartTransaction()

            Dim btr As BlockTableRecord = TryCast(ts1.GetObject(db.CurrentSpaceId, OpenMode.[ForWrite]), BlockTableRecord)

            Dim lst_Obj1 = New List(Of Block_xuat_BTK)()
            For Each objID As SelectedObject In SSKanWall_BTK.Value
                Dim br As BlockReference = TryCast(ts1.GetObject(objID.ObjectId, OpenMode.ForRead), BlockReference)
                ' Block_xuat_BTK receives the open transaction, so it must be built before ts1 is
                ' committed or disposed.
                Dim obj As New Block_xuat_BTK(br, ts1)

                lst_Obj1.Add(obj)

            Next
            Dim data As New List(Of List(Of String))

            Dim totalMass As Double = 0
            ' Sorting on negated Y gives descending Y, so the topmost block in the drawing comes
            ' first: blocks at Y 100, 50 and 200 become rows 200, 100, 50.
            For Each FamilyStandard In lst_Obj1.OrderBy(Function(x) -x.BlockReference.Position.Y)

                Dim row As New List(Of String)
                ' These seven values in this order define the table columns; the Excel export
                ' formats exactly columns 1 to 7 to match.
                row.Add(FamilyStandard.STT)
                row.Add(FamilyStandard.DuongKinh)
                row.Add(FamilyStandard.ChieuDai)
                row.Add(FamilyStandard.OneCK)
                row.Add(FamilyStandard.ToanBo)
                row.Add(FamilyStandard.TongChieuDai)
                row.Add(FamilyStandard.TrongLuong)
                data.Add(row)
                Dim massValue As Double = 0
                ' Weights that do not parse as numbers are skipped and add nothing to the total.
                If Double.TryParse(FamilyStandard.TrongLuong, massValue) Then
                    totalMass += massValue
                End If

            Next
            allRows.AddRange(data)
            ts1.Commit()
        End Using

        ' Clearing first makes each new selection replace the table instead of appending to it.
        Data_BTK.Rows.Clear()
        Rows = New List(Of String)
        For Each Str As List(Of String) In allRows
            Rows.Add(String.Join(vbTab, Str.ToArray))
            ' Each seven-item array fills one grid row, so the grid needs at least seven columns.
            Data_BTK.Rows.Add(Str.ToArray())
        Next

        For Each Str As List(Of String) In allRows
            ' Also echoes every row, tab-separated, to the command line.
            ed1.WriteMessage(vbLf & String.Join(vbTab, Str.ToArray))
        Next
    End Sub
    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        ' With an empty grid nothing is exported and Excel is never started.
        If Data_BTK.Rows.Count = 0 Then Exit Sub
        ' Prepare Excel instance
        Dim xlApp As Microsoft.Office.Interop.Excel.Application
        Dim xlType As Type = sxCAD.Marshal2.GetTypeFromProgID(_xlClassId, True)
        ' GetActiveObject throws when no Excel is running, and the catch falls back to starting a
        ' new instance from the resolved type.
        Try
            ' If Excel is already running, get the active instance
            xlApp = vallaVan.Marshal2.GetActiveObject(_xlClassId)
        Catch
            ' Otherwise create a new instance
            xlApp = System.Activator.CreateInstance(xlType, True)
        End Try

        If xlApp Is Nothing Then
            MessageBox.Show("Excel is not properly installed!!")
            Return
        End If
        ' Screen updates and alerts stay off during the many cell writes and are turned back on
        ' once formatting is done.
        xlApp.ScreenUpdating = False
        xlApp.DisplayAlerts = False
        ' Create a new workbook
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook
        workbook = xlApp.Workbooks.Add(System.Reflection.Missing.Value)

        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet
        worksheet = workbook.Worksheets(1)
        Dim rowIndex As Integer = 1
        ' Grid row i goes to worksheet row i with one-based indices, and no separate header row is
        ' written, so the first grid row lands in row 1.
        For Each row As DataGridViewRow In Data_BTK.Rows
            Dim cellIndex As Integer = 1
            For Each cell As DataGridViewCell In row.Cells
                ' Thay giá trị rỗng bằng chuỗi rỗng hoặc giá trị mặc định
                worksheet.Cells(rowIndex, cellIndex) = If(cell.Value Is Nothing, "", cell.Value)
                cellIndex += 1
            Next
            rowIndex += 1
        Next
        'Viền và kích thước bảng
        Dim allData As Microsoft.Office.Interop.Excel.Range
        ' The range spans every grid row across seven columns; with 12 rows it is A1:G12.
        allData = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(Data_BTK.Rows.Count, 7))
        Draws.BorderAll(allData)
        'Format Data
        allData.Columns(1).ColumnWidth = 5
        allData.Columns(1).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(1).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(2).ColumnWidth = 10
        allData.Columns(2).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(2).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(3).ColumnWidth = 15
        allData.Columns(3).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(3).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(4).ColumnWidth = 10
        allData.Columns(4).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(4).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(5).ColumnWidth = 10
        allData.Columns(5).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(5).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(6).ColumnWidth = 15
        allData.Columns(6).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(6).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        allData.Columns(7).ColumnWidth = 15
        allData.Columns(7).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        allData.Columns(7).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        ' Row heights are auto-fitted after the widths are set so that heights follow the final
        ' column sizes.
        allData.Rows.AutoFit()

        Dim Head As Microsoft.Office.Interop.Excel.Range
        ' This range is row 1, which holds the first grid row because no header was written.
        Head = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(1, 7))
        Head.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Head.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        xlApp.ScreenUpdating = True
        xlApp.DisplayAlerts = True

        ' Make Excel visible
        xlApp.Visible = True

    End Sub
    ''' <summary>
    ''' Cells are joined with tabs and rows with line feeds, so pasting into Excel splits them back
    ''' into columns; a row of 1, 10 and 2500 becomes "1&lt;tab&gt;10&lt;tab&gt;2500".
    ''' </summary>
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        If Data_BTK.Rows.Count = 0 Then Exit Sub

        Dim tableText As New List(Of String)

        For Each row As DataGridViewRow In Data_BTK.Rows
            Dim rowText As New List(Of String)

            For Each cell As DataGridViewCell In row.Cells
                ' Unlike the Excel export, values are converted to text here with ToString.
                rowText.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next

            tableText.Add(String.Join(vbTab, rowText))
        Next

        Clipboard.SetText(String.Join(vbLf, tableText))

        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

    Private Sub btn_autocad_Click(sender As Object, e As EventArgs) Handles btn_autocad.Click
        View_AutoCAD()
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Each picture box passes its own module-level link string to OpenShell.
        OpenShell(Module_vallavan.link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(Module_vallavan.link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter

        ' The size is saved before enlarging so that MouseLeave can restore it exactly.
        initialSize = pic_vallaVan.Size
        With pic_vallaVan
            ' Grows by 10 percent per side, for example 40 by 40 becomes 44 by 44; the fractional
            ' products are converted to whole pixels when the Size is built.
            .Size = .Size + New Size(.Width * 0.1, .Height * 0.1)
        End With

    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave

        ' Restores whatever size was saved by the most recent MouseEnter on any of the picture
        ' boxes.
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        With pic_zalo
            .Size = .Size + New Size(.Width * 0.1, .Height * 0.1)
        End With
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        With pic_youtube
            .Size = .Size + New Size(.Width * 0.1, .Height * 0.1)
        End With
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        With Pic_facebook
            .Size = .Size + New Size(.Width * 0.1, .Height * 0.1)
        End With
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class
