' Reads sixteen '^'-separated fields stored as extended data on selected drawing lines and turns
' them into six rounded quantity formulas and two totals for a strip foundation. The text formulas
' and totals go to xuat_tien_luong_ra_cad.EX_DT_TL_MBKC, which draws a table at a point the user
' picks. The rest of the class handles the form: it closes the form, opens stored links from
' picture and link clicks, and enlarges pictures on hover. The four hover handler pairs share one
' initialSize field, which each enter handler stores and each leave handler restores.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "Móng băng kích thước cấu kiện- END"

    ''' <summary>
    ''' Registers XUATTLMBKC as a drawing command. The steps run in order: select objects, parse the
    ''' fields, compute the quantities, ask for an insertion point, then hand the formula text and
    ''' totals to the table writer.
    ''' </summary>
    <CommandMethod("XUATTLMBKC")> _
    Sub xuat_tien_luong_MBKC()
        ' Any runtime error, such as a short field list or a non-numeric field, stops the command
        ' and writes the error to the command line without producing the table.
        On Error GoTo Loi_xuat_tien_luong
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor()
        Dim prSelSet4 As PromptSelectionResult = ed.GetSelection()


        ' The sixteen operands start at zero and change only when a selected line carries the
        ' expected extended data.
        Dim b, c, d, e, g, i, j, k, l, n, o, p, r, s, u, x As Decimal
        Dim ss As SelectionSet = prSelSet4.Value
        ' A cancelled or empty selection leaves Value as Nothing or the count at zero, so the
        ' command ends silently without drawing a table.
        If ss Is Nothing OrElse ss.Count = 0 Then
            Exit Sub
        End If
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction is only used to open objects for reading and is disposed at End Using
        ' without a commit.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Every matching line overwrites all sixteen operands, so only the last matching line
            ' in selection order supplies the values used below.
            For Each acSSObj As SelectedObject In ss
                Dim ent As Entity
                ent = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                If ent.GetType().Name = "Line" Then
                    Dim line As Line = TryCast(ent, Line)
                    Dim objDbObject As DBObject = acTrans.GetObject(line.ObjectId, OpenMode.ForRead)
                    ' Objects without extended data under mdl_mongdon.XData_MAT_BANG_KET_CAU are
                    ' skipped and leave the operands unchanged.
                    Dim xdata As ResultBuffer = objDbObject.GetXDataForApplication(mdl_mongdon.XData_MAT_BANG_KET_CAU)
                    If xdata IsNot Nothing Then
                        Dim str As String = ""

                        ' If the buffer holds several string entries (type code 1000), the last
                        ' one is kept.
                        For Each item As TypedValue In xdata
                            If item.TypeCode = 1000 Then
                                str = item.Value

                            End If
                        Next

                        ' At least sixteen fields are expected. With fewer, the index lookup fails
                        ' and the handler at Loi_xuat_tien_luong reports the error.
                        Dim sobien() As String = str.Split("^")

                        ' The fields at positions 0, 4, 8 and 12 are used as written. Every other
                        ' field is divided by 1000, so a stored 600 becomes 0.6.
                        b = CDbl(sobien(0))      'he_so_m2 = tds1
                        c = sobien(1) / 1000        ' rong_mong_m_kc_tpbv
                        d = sobien(2) / 1000        ' cao_mong_m_kc_tpbv
                        e = sobien(3) / 1000       ' chieu_day_dam_moi_chan_gom_be_tong_mong_m_kc_tpbv
                        g = CDbl(sobien(4))        'he_so_TE_m3 = tds2
                        i = sobien(5) / 1000        '  rong_te_m_kc_tpbv
                        j = sobien(6) / 1000        ' cao_te_m_kc_tpbv
                        k = sobien(7) / 1000        ' chieu_day_lop_bt_ket_cau_te_m_kc_tpbv
                        l = CDbl(sobien(8))        'he_so_cot_m3 = tds3
                        n = sobien(9) / 1000        ' rong_cot_m_kc_tpbv
                        o = sobien(10) / 1000        '  cao_cot_m_kc_tpbv
                        p = sobien(11) / 1000         ' chieu_day_lop_bt_ket_cau_cot_m_kc_tpbv
                        r = CDbl(sobien(12))        'he_so_mong_m2 = tds5
                        s = sobien(13) / 1000        ' rong_mong_m_kc_tpbv
                        u = sobien(14) / 1000        '  cao_mong_m_kc_tpbv
                        x = sobien(15) / 1000
                        ' chieu_day_de_mong_m_kc_tpbv

                    End If
                End If

            Next

        End Using
        ' If no selected line had matching data, b is still zero here and the division below sends
        ' control to the error handler.
        Dim phuong_phap_xac_dinh_KL_vua_mong_M1, kq_phuong_phap_xac_dinh_KL_vua_mong_M1 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_vua_mong_M1, dat_tinh_kq_phuong_phap_xac_dinh_KL_vua_mong_M1 As String
        ' A b of zero makes r / b throw, so the command stops with a message.
        ' Example: r=2, b=1, s=0.5, u=0.3, x=0.1, e=0.2 gives 2*0.5*2*0.4 - 1*0.2*2*0.4 = 0.8 -
        ' 0.16 = 0.64.
        phuong_phap_xac_dinh_KL_vua_mong_M1 = Math.Round(r / b * s * 2 * (u + x) - b * e * 2 * (u + x), 3)
        ' Each text formula repeats the operands joined with &, so the table shows the substituted
        ' expression followed by the rounded result. Here r / b appears as a single
        ' already-divided number.
        dat_tinh_phuong_phap_xac_dinh_KL_vua_mong_M1 = r / b & "*" & s & "*" & 2 & "*(" & u & "+" & x & ")" & "-" & b & "*" & e & "*" & 2 & "*(" & u & "+" & x & ")" & " = " & phuong_phap_xac_dinh_KL_vua_mong_M1
        '-----------------------------------------------------------------

        Dim phuong_phap_xac_dinh_KL_bt_cot_M3, kq_phuong_phap_xac_dinh_KL_bt_cot_M3 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_bt_cot_M3, dat_tinh_kq_phuong_phap_xac_dinh_KL_bt_cot_M3 As String
        Dim V_cot As Decimal
        ' Example: l=1, n=0.2, o=0.3, p=0.025, with g=0 and r=0, gives 1*0.2*(0.3+0.05) = 0.07.
        phuong_phap_xac_dinh_KL_bt_cot_M3 = Math.Round(l * n * (o + 2 * p) + g * i * (j + 2 * k) - r * (k * 2 * (u + x)), 3)
        dat_tinh_phuong_phap_xac_dinh_KL_bt_cot_M3 = l & "*" & n & "*" & "(" & o & "+" & 2 & "*" & p & ")+" & g & "*" & i & "*" & "(" & j & "+" & 2 & "*" & k & ")" & "-" & r & "*" & "(" & k & "*" & 2 & "*" & "(" & u & "+" & x & ")" & ")" & " = " & phuong_phap_xac_dinh_KL_bt_cot_M3

        '-----------------------------------------------------------------

        Dim phuong_phap_xac_dinh_KL_bt_mong_M8, kq_phuong_phap_xac_dinh_KL_bt_mong_M8 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M8, dat_tinh_kq_phuong_phap_xac_dinh_KL_bt_mong_M8 As String
        ' Example: b=1, c=0.6, d=0.4, e=0.1, with r=0, l=0 and g=0, gives 0.6*0.4 +
        ' 2*0.1*(0.6+0.4) = 0.24 + 0.2 = 0.44.
        phuong_phap_xac_dinh_KL_bt_mong_M8 = Math.Round(b * (c * d + 2 * e * (c + d) - r / b * u * x - l * n * o - g * i * j), 3)
        dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M8 = b & "*" & "(" & c & "*" & d & "+" & 2 & "*" & e & "*" & "(" & c & "+" & d & ")" & "-" & r / b & "*" & u & "*" & x & "-" & l & "*" & n & "*" & o & "-" & g & "*" & i & "*" & j & ")" & " = " & phuong_phap_xac_dinh_KL_bt_mong_M8
        ' The first total adds the already-rounded M1, M3 and M8 values as Decimal, so no further
        ' rounding is needed.
        Dim tong_the_tich_1_1 = phuong_phap_xac_dinh_KL_vua_mong_M1 + phuong_phap_xac_dinh_KL_bt_cot_M3 + phuong_phap_xac_dinh_KL_bt_mong_M8

        '-----------------------------------------------------------------
        Dim phuong_phap_xac_dinh_KL_de_mong_M9, kq_phuong_phap_xac_dinh_KL_de_mong_M9 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_de_mong_M9, dat_tinh_kq_phuong_phap_xac_dinh_KL_de_mong_M9 As String
        ' Example: r=2, b=1, s=0.5, u=0.3, x=0.1, e=0.2 gives 2*(0.015 - 0.006) = 0.018.
        phuong_phap_xac_dinh_KL_de_mong_M9 = Math.Round(r / b * (s * u * x - b * e * u * x), 3)
        dat_tinh_phuong_phap_xac_dinh_KL_de_mong_M9 = r / b & "*" & "(" & s & "*" & u & "*" & x & "-" & b & "*" & e & "*" & u & "*" & x & ")" & " = " & phuong_phap_xac_dinh_KL_de_mong_M9

        '-----------------------------------------------------------------

        Dim kq_phuong_phap_xac_dinh_KL_de_mong_va_bt_mong_M7, kq_phuong_phap_xac_dinh_KL_de_mong_M10 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_de_mong_va_bt_mong_M7, dat_tinh_kq_phuong_phap_xac_dinh_KL_de_mong_va_bt_mong_M7, dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M10, dat_tinh_kq_phuong_phap_xac_dinh_KL_bt_mong_M10 As String
        ' Example: b=1, l=1, n=0.2, o=0.3, p=0.025, g=0, r=0 gives 1*(1*0.2*0.3*0.025) = 0.0015,
        ' which rounds to 0.002.
        kq_phuong_phap_xac_dinh_KL_de_mong_M10 = Math.Round(b * (l * n * o * p + g * i * j * k) - r * k * u * x, 3)
        dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M10 = b & "*" & "((" & l & "*" & n & "*" & o & "*" & p & ")" & "+" & "(" & g & "*" & i & "*" & j & "*" & k & "))-(" & r & "*" & k & "*" & u & "*" & x & ")" & " = " & kq_phuong_phap_xac_dinh_KL_de_mong_M10

        '-----------------------------------------------------------------
        Dim phuong_phap_xac_dinh_KL_cot_M2, kq_phuong_phap_xac_dinh_KL_cot_M2 As Decimal
        Dim dat_tinh_phuong_phap_xac_dinh_KL_cot_M2, dat_tinh_kq_phuong_phap_xac_dinh_KL_cot_M2 As String
        ' Example: b=1, c=0.6, d=0.4, e=0.2 gives 0.048.
        phuong_phap_xac_dinh_KL_cot_M2 = Math.Round(b * c * d * e, 3)
        dat_tinh_phuong_phap_xac_dinh_KL_cot_M2 = b & "*" & c & "*" & d & "*" & e & " = " & phuong_phap_xac_dinh_KL_cot_M2
        ' The second total adds the rounded M9, M10 and M2 values.
        Dim tong_the_tich_1_2 = phuong_phap_xac_dinh_KL_de_mong_M9 + kq_phuong_phap_xac_dinh_KL_de_mong_M10 + phuong_phap_xac_dinh_KL_cot_M2
        ' Only the X and Y of pt are passed on below, so the table is placed by the picked point's
        ' plan position.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt bảng dự toán móng băng")
        ' The arguments go in this order: M1, M3 and M8 text, then the first total, then M9, M10
        ' and M2 text, then the second total, after a fixed key string.
        Call xuat_tien_luong_ra_cad.EX_DT_TL_MBKC(pt.X, pt.Y, "KL_MAT_BANG_KET_CAU", dat_tinh_phuong_phap_xac_dinh_KL_vua_mong_M1, dat_tinh_phuong_phap_xac_dinh_KL_bt_cot_M3, dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M8, tong_the_tich_1_1, dat_tinh_phuong_phap_xac_dinh_KL_de_mong_M9, dat_tinh_phuong_phap_xac_dinh_KL_bt_mong_M10, dat_tinh_phuong_phap_xac_dinh_KL_cot_M2, tong_the_tich_1_2)
        ' Leaving here keeps the success path from running into the error handler below.
        Exit Sub

Loi_xuat_tien_luong:
        ' The error text goes on a new command-line line after the fixed prefix.
        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Không xuất được bảng dự toán: " & Err.Description)

    End Sub
#End Region

    ''' <summary>
    ''' Closes this form only; the registered command above does not depend on it being open.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub pic_vallaVan_Click(sender As Object, e As System.EventArgs) Handles pic_vallaVan.Click
        ' Process.Start hands the stored address to the system's default handler. The other three
        ' picture clicks do the same with link_FB, link_ZL and link_YTB.
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As System.EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)

    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As System.EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)

    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As System.EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)

    End Sub

    ''' <summary>
    ''' The current size is saved to initialSize before growing the picture by a tenth of each side.
    ''' For example, 50x40 becomes 55x44.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As System.EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As System.EventArgs) Handles pic_vallaVan.MouseLeave
        ' Restores whatever size the most recent enter handler stored in the shared initialSize
        ' field.
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As System.EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As System.EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As System.EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As System.EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As System.EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As System.EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited so it shows in the visited colour, then opens a fixed address.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://huongdan.example/video")
    End Sub
End Class
