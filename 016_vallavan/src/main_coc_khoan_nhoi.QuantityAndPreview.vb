' Handles the quantity and section-preview controls of the main_coc_khoan_nhoi form. Two buttons
' recompute the Data123 grid through tong_hop_kl_CKN and then show txtGiaTriChuyen. Two others run
' Excel export or a clipboard copy of that grid only when Active_main.Kiem_Tra_Ban_Quyen99 is
' True, and show Active_main modally otherwise. Each of the three combo boxes redraws picDetail as
' a circular section: Draw_Detail_Section makes the bitmap, Draw_Detail_Section_Ex scales and
' places the circles, and Add_SNode paints each one.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Net.Mail
Imports Microsoft.Office.Interop


Partial Public Class main_coc_khoan_nhoi
    Inherits System.Windows.Forms.Form


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        tong_hop_kl_CKN(Data123)
        ' txtGiaTriChuyen is read after tong_hop_kl_CKN returns, so the box shows the value from
        ' this run.
        txt_tong_gia_tri_cong_trinh.Text = txtGiaTriChuyen
    End Sub

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = True Then
            Xuat_tl_excel_ok(Data123)
        Else
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
        End If
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = True Then

            ' An empty grid copies nothing and shows no message.
            If Data123.Rows.Count = 0 Then
                Return
            End If

            Dim rows As New List(Of String)

            For Each row As DataGridViewRow In Data123.Rows

                Dim values As New List(Of String)

                For Each cell As DataGridViewCell In row.Cells
                    ' Empty cells become empty strings, so every row keeps the same number of
                    ' tab-separated columns.
                    values.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
                Next

                rows.Add(String.Join(vbTab, values))

            Next
            ' Cells are joined with tabs and rows with line feeds, so pasting into Excel puts each
            ' value in its own cell.
            Clipboard.SetText(String.Join(vbLf, rows))

            MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")


        Else
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        tong_hop_kl_CKN(Data123)
        txt_tong_gia_tri_cong_trinh.Text = txtGiaTriChuyen
    End Sub

    Private Sub comb1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_sl_thep_11.SelectedIndexChanged
        If Not txt_sl_thep_11.SelectedIndex = -1 Then

            ' The item text is converted to Integer when passed to Draw_Detail_Section, so items
            ' must be numeric text; the bar diameter is fixed at 18 for all three lists.
            Dim sl_Thep123 As String = txt_sl_thep_11.SelectedItem.ToString

            Draw_Detail_Section(sl_Thep123, 18)
        End If


    End Sub
    Private Sub comb2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_sl_thep_22.SelectedIndexChanged
        If Not txt_sl_thep_22.SelectedIndex = -1 Then

            Dim sl_Thep123 As String = txt_sl_thep_22.SelectedItem.ToString

            Draw_Detail_Section(sl_Thep123, 18)
        End If
    End Sub
    Private Sub comb3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_sl_thep_33.SelectedIndexChanged
        If Not txt_sl_thep_33.SelectedIndex = -1 Then

            Dim sl_Thep123 As String = txt_sl_thep_33.SelectedItem.ToString

            Draw_Detail_Section(sl_Thep123, 18)
        End If
    End Sub
    Public Sub Draw_Detail_Section(sl_Thep As Integer, dk_Thep As Integer)
        '8P25
        Dim im_Width As Integer = picDetail.Width
        Dim im_Height As Integer = picDetail.Height
        Dim bm As New Bitmap(im_Width, im_Height)
        Draw_Detail_Section_Ex(bm, sl_Thep, dk_Thep)
        ' The old image is disposed only after the new one is assigned, so the PictureBox never
        ' holds a disposed bitmap.
        Dim oldImage As Image = picDetail.Image
        picDetail.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub
    Public Sub Draw_Detail_Section_Ex(bm As Bitmap, sl_Thep As Integer, dk_Thep As Integer)
        Dim B As Decimal = dk_Thep
        Dim H As Decimal = dk_Thep
        Dim Decu_F As Decimal = 7.5
        Dim Decu_Fi As Decimal = 5.5
        Dim Gioihan As Single = 150

        'Phac hoa hinh anh vao khung
        Dim Pic_HighLimit As Decimal = bm.Height - 2 * Gioi_Han_Y_1
        Dim Pic_WidthLimit As Decimal = bm.Width - 2 * Gioi_Han_X_1
        ' The centre comes from the unclamped area, so the drawing stays centred after the size is
        ' clamped to 150 below.
        Dim gioi_han_toa_do_X As Decimal = Pic_WidthLimit / 2 + Gioi_Han_X_1
        Dim gioi_han_toa_do_Y As Decimal = Pic_HighLimit / 2 + Gioi_Han_Y_1


        If Pic_HighLimit > Gioihan Then
            Pic_HighLimit = Gioihan
        End If
        If Pic_WidthLimit > Gioihan Then
            Pic_WidthLimit = Gioihan
        End If
        ' B equals H, so tyle is the clamped limit divided by dk_Thep; for example, a 280 by 380
        ' area clamps to 150, and with dk_Thep 18 tyle is about 8.33, making B 150.
        Dim tyle As Decimal = Math.Min(Pic_HighLimit / H, Pic_WidthLimit / B)
        B = B * tyle
        H = H * tyle

        Decu_F = 10
        Decu_Fi = SYS_DESIGN_Bar_Ao * tyle - Decu_F


        Add_SNode(bm, gioi_han_toa_do_X, gioi_han_toa_do_Y, B, False, Color.Black)
        ' The inner circle is inset by Decu_F (10) on each side, so with B at 150 its diameter is
        ' 130.
        Add_SNode(bm, gioi_han_toa_do_X, gioi_han_toa_do_Y, B - 2 * Decu_F, False, Color.YellowGreen)

        Dim Ban_Kinh As Decimal = (B - 2 * Decu_F) / 2
        ' Bar circles get a diameter of dk_Thep*2/3, with centres on the inner radius minus this
        ' value; with dk_Thep 18 and Ban_Kinh 65, bars are 12 wide on radius 59.
        Dim Dien_Tich_1_Thep As Decimal = dk_Thep / 3
        ' Bars are spaced evenly by 2π/sl_Thep, starting at angle 0 on the right; with 8 bars, i =
        ' 2 lands at π/2 straight above the centre, because y is subtracted for screen
        ' coordinates. A count of zero draws no bars.
        For i As Integer = 0 To sl_Thep - 1 Step 1
            'vẽ cốt thép
            Dim Vtri_rad As Double = 2 * Math.PI / sl_Thep * i
            'x = (r - deltaR) * cos(radian)
            Dim x As Double = (Ban_Kinh - Dien_Tich_1_Thep) * Math.Cos(Vtri_rad)
            'y = (r - deltaR) * sin(radian)
            Dim y As Double = (Ban_Kinh - Dien_Tich_1_Thep) * Math.Sin(Vtri_rad)
            'Plus O for coordinates
            x = gioi_han_toa_do_X + x
            'different ways of sinus do not require -
            y = gioi_han_toa_do_Y - y
            Add_SNode(bm, x, y, Dien_Tich_1_Thep * 2, True, Color.Firebrick)
        Next i
    End Sub
    ''' <summary>
    ''' Centres a circle of diameter D on X,Y, outlined with a 3-pixel pen and filled when fill is
    ''' True; a new Graphics is created and disposed on each call.
    ''' </summary>
    Public Sub Add_SNode(ByRef bm As Bitmap, X As Decimal, Y As Decimal, D As Decimal, fill As Boolean, cl As Color)
        Using gr As Graphics = Graphics.FromImage(bm)
            Using thick_pen As New Pen(cl, 3)
                gr.DrawEllipse(thick_pen, X - D / 2, Y - D / 2, D, D)
                If fill Then
                    Using br As New SolidBrush(cl)
                        gr.FillEllipse(br, X - D / 2, Y - D / 2, D, D)
                    End Using
                End If
            End Using
        End Using
    End Sub
End Class
