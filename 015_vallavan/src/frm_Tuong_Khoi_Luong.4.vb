Imports System.ComponentModel
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.DuToan
Imports Newtonsoft.Json

Partial Public Class frm_Tuong_Khoi_Luong
    Inherits System.Windows.Forms.Form


#Region "BTN Excel"
    Private Sub btn_excel_Link_Click(sender As Object, e As EventArgs) Handles btn_excel_Link.Click
        Dim ac As New Active_main
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        Xuat_tl_excel_New260725(Data123)

        Dim ed9 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed9.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub
#End Region

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim ac As New Active_main
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        Xuat_tl_excel_New251224(Data123)

        Dim ed9 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed9.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub


#Region "BTN Copy_Excel"
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim ac As New Active_main
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        ' With an empty grid the clipboard is left untouched.
        If Data123.Rows.Count = 0 Then Return

        ' Tạo danh sách tạm để chứa dữ liệu
        Dim clipBuilder As New List(Of String)

        For Each row As DataGridViewRow In Data123.Rows
            Dim rowBuilder As New List(Of String)

            ' Empty cells become empty text, so every cell keeps its tab slot and the columns stay
            ' aligned when pasted.
            For Each cell As DataGridViewCell In row.Cells
                ' Lấy giá trị của từng ô và thêm vào danh sách
                rowBuilder.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next

            ' Thêm dòng hiện tại vào danh sách tạm, cách nhau bằng tab
            clipBuilder.Add(String.Join(vbTab, rowBuilder))
        Next

        ' Gắn dữ liệu vào Clipboard
        System.Windows.Clipboard.SetText(String.Join(vbLf, clipBuilder))

        System.Windows.MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub


#End Region


    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        ' When DKL is empty, the quantity button's handler runs first. DKL is serialized
        ' afterwards whatever its count.
        If DKL.Count = 0 Then btn_lay_khoi_luong_Click(Nothing, Nothing)

        Debug.Print(CStr(DKL.Count))
        Dim fileName As String = Files.GetSavePath(Me.[GetType]().FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)
        ' A cancelled dialog gives Nothing or an empty path, and either one stops the export.
        If fileName Is Nothing OrElse fileName = "" Then
            Return
        End If


        If File.Exists(fileName) Then
            File.Delete(fileName)

        End If

        ' The file is written only if the path no longer exists, so a failed delete throws before
        ' anything is written.
        If File.Exists(fileName) = False Then
            File.WriteAllText(fileName, JsonConvert.SerializeObject(DKL))

        End If
    End Sub

End Class
