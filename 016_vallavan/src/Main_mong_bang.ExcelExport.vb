' Handles two table actions and one picture toggle on the form. Both button handlers first create
' Active_main and call Kiem_Tra_Ban_Quyen99. If it returns False, they show that form modally and
' stop. Otherwise the export button passes the Data123 grid to Xuat_tl_excel_ok, and the copy
' button puts the grid's rows on the clipboard. An_hien_MC_mong sets which pictures are visible
' from the checked option.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim active11 = New Active_main()
        If active11.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(active11)
            Exit Sub
        End If
        Xuat_tl_excel_ok(Data123)
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim active11 = New Active_main()
        If active11.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(active11)
            Exit Sub
        End If
        ' An empty grid leaves the clipboard unchanged and shows no message.
        If Data123.Rows.Count = 0 Then Exit Sub

        Dim lines As New List(Of String)

        ' Lặp từng hàng của DataGridView
        For Each row As DataGridViewRow In Data123.Rows
            Dim rowValues As New List(Of String)
            For Each cell As DataGridViewCell In row.Cells
                ' A cell with no value becomes an empty string, so each row keeps one
                ' tab-separated field per cell; cells "A", Nothing, "3" give A, tab, tab, 3.
                rowValues.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next

            ' Ghép các ô
            lines.Add(String.Join(vbTab, rowValues))
        Next

        ' Copy vào Clipboard
        Clipboard.SetText(String.Join(vbLf, lines))

        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

    Public Sub An_hien_MC_mong()
        ' PictureBox1 stays visible in every branch; if no option is checked, nothing changes.
        If mc_thuong.Checked Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = True
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = False
        ElseIf mc_lech_trai.Checked Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = True
        ElseIf mc_lech_phai.Checked Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = True
            pic_mb_trai.Visible = False
        End If
    End Sub

End Class
