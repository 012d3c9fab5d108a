' Copies the Data123 grid to the clipboard as tab-separated text for pasting into a spreadsheet,
' then writes a thank-you line to the active AutoCAD document's command line. A second handler
' asks for confirmation, saves the form's settings under the current version name in the user
' store file, and then reloads the version list from that same file.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Interop
Imports System.Windows.Documents
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb
Imports vallavan.DuToan
Imports vallavan.DuToan.DinhMuc
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports ExcelDataReader

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

#Region "copy excel"
Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
    ' An empty grid exits before anything is written, so the clipboard keeps its old contents.
    If Data123.Rows.Count = 0 Then Exit Sub
    Dim excelPasteData As New List(Of String)()

    For Each row As DataGridViewRow In Data123.Rows
        Dim rowData As New List(Of String)()
        For Each cell As DataGridViewCell In row.Cells
            ' Empty cells become empty strings so columns stay aligned; values 5, Nothing, "m3"
            ' give "5", tab, tab, "m3".
            rowData.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
        Next

        ' Nối các ô trong một dòng bằng dấu tab
        excelPasteData.Add(String.Join(vbTab, rowData))
    Next

    ' Nối các dòng bằng ký tự xuống dòng
    Clipboard.SetText(String.Join(vbLf, excelPasteData))

    MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    ' This assumes an AutoCAD document is active when the button is clicked.
    Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    editor.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
End Sub
#End Region

    Private Sub Butsua_Click(sender As Object, e As EventArgs)
        ' Editing is only offered when a version name has already been set.
        If Not String.IsNullOrEmpty(NameVersion) Then
            Dim xc = MessageBox.Show("Bạn có muốn chỉnh sửa version tên: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)
            If xc = DialogResult.Yes Then

                Dim rs = UpdateSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, NameVersion)
                ' Success is judged by the returned text containing "OK"; only then is
                ' DATA_VERSION re-read from the store file.
                If rs.Contains("OK") Then
                    DATA_VERSION = OpenSettingAsVersion(PATH_FILE_USER_STORE)

                    MessageBox.Show("Cập nhật thành công")
                Else
                    MessageBox.Show("Cập nhật thất bại")
                End If



            End If
        End If
    End Sub

End Class
