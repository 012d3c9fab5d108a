' Draws a reinforced column-neck detail into the AutoCAD drawing from the values typed into this
' form: a plan section, an elevation section A-A with levels, and a rebar schedule row. The click
' handler reads every number first, hides the form, asks for an insertion point, then places each
' view by offsets from that point. The plan and the schedule are anchored to the picked point, and
' the elevation is anchored 3000 + Xcc to its left. The level boxes stay linked: editing the top
' level recomputes the two lower ones.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Input boxes read by the draw handler. SL_fa2, SL_fa3 and DK_fa_dai are combo boxes but are
    ''' read through Text like the rest, so a typed value works as well as a picked one.
    ''' </summary>
    Friend WithEvents So_luong_CC As System.Windows.Forms.TextBox
    Friend WithEvents ten_CC As System.Windows.Forms.TextBox
    Friend WithEvents L1cc As System.Windows.Forms.TextBox
    Friend WithEvents hdamMB As System.Windows.Forms.TextBox
    Friend WithEvents A_fa_dai As System.Windows.Forms.TextBox
    Friend WithEvents DK_fa_dai As System.Windows.Forms.ComboBox
    Friend WithEvents SL_fa1 As System.Windows.Forms.TextBox
    Friend WithEvents norlazo_ve As System.Windows.Forms.TextBox
    Friend WithEvents Ycc As System.Windows.Forms.TextBox
    Friend WithEvents Xcc As System.Windows.Forms.TextBox
    Friend WithEvents SL_fa3 As System.Windows.Forms.ComboBox
    Friend WithEvents SL_fa2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cao_do_3 As System.Windows.Forms.TextBox
    Friend WithEvents Cao_do_2 As System.Windows.Forms.TextBox
    Friend WithEvents Cao_do_1 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel

    Private Sub VE_CO_COT_Click(sender As Object, e As EventArgs)
        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        Call molDraw_ORG.Create_Dim_Style_Sub()
        Dim ten_BV As String = Me.ten_CC.Text
        ' Every numeric box is parsed with CDec before On Error Resume Next takes effect, so a
        ' blank or non-numeric entry raises here and the form is never hidden.
        Dim So_luong As Decimal = CDec(Me.So_luong_CC.Text)
        ' These locals shadow the Xcc and Ycc fields, which is why the text boxes are reached
        ' through Me.
        Dim Xcc, Ycc As Decimal
        Xcc = CDec(Me.Xcc.Text)
        Ycc = CDec(Me.Ycc.Text)
        Dim BV As Decimal = CDec(Me.norlazo_ve.Text)

        Dim SL_F1, SL_F2, SL_F3, DK_F1, DK_F2, DK_F3, L_Dai, AG_dai, hdam, L1, L2 As Decimal
        SL_F1 = CDec(Me.SL_fa1.Text)
        DK_F1 = CDec(Me.DK_fa1.Text)
        SL_F2 = CDec(Me.SL_fa2.Text)
        DK_F2 = CDec(Me.DK_fa2.Text)
        SL_F3 = CDec(Me.SL_fa3.Text)
        DK_F3 = CDec(Me.DK_fa3.Text)

        L_Dai = CDec(Me.DK_fa_dai.Text)
        AG_dai = CDec(Me.A_fa_dai.Text)
        hdam = CDec(Me.hdamMB.Text)
        L1 = CDec(Me.L1cc.Text)
        L2 = CDec(Me.L2cc.Text)

        Dim L_chan As Decimal = 150
        ' The form is hidden so the user can pick in the drawing window.
        Call Me.Hide()
        ' From here on, a runtime error in any drawing call, such as a cancelled point pick, skips
        ' to the next statement instead of stopping the drawing.
        On Error Resume Next
        ' The picked point is stored in Me.pt, and the plan-view calls below take their
        ' coordinates relative to pt.X and pt.Y.
        Call ChonDiemChen(Point3d.Origin, Me.pt, New String() {"Chọn vị trí đặt bản vẽ cổ cột"})
        Call Addline1(0, 0, 0, Ycc, "LA.BT", pt.X, pt.Y)
        Call Addline1(0, Ycc, Xcc, Ycc, "LA.BT", pt.X, pt.Y)
        Call Addline1(Xcc, Ycc, Xcc, 0, "LA.BT", pt.X, pt.Y)
        Call Addline1(Xcc, 0, 0, 0, "LA.BT", pt.X, pt.Y)
        Call VeDaiHCN(0, 0, Xcc, Ycc, "LA.TD", 2, BV, pt.X, pt.Y)

        Dim DK_ThepChu As Decimal = 18

        ' Bars along X are the two corner bars plus SL_F3 intermediate bars, and likewise SL_F2
        ' along Y.
        Dim SLThepChuX As Decimal = 2 + SL_F3
        Dim SLThepChuY As Decimal = 2 + SL_F2


        ' Bar rows sit cover plus 30 in from each face. For example, Xcc = 400 and BV = 25 give
        ' 400 − 2·55 = 290.
        Dim Dai_CTLX As Decimal = Xcc - 2 * (BV + 30)
        Dim Dai_CTLY As Decimal = Ycc - 2 * (BV + 30)
        ' Both calls share the same origin and extents and differ only in which count is fixed at
        ' 2.
        Call Hacth_Array2(0 + BV + 30, 0 + BV + 30, DK_ThepChu, "LA.TC", "LA.TC", SLThepChuX, 2, Dai_CTLX, Dai_CTLY, pt.X, pt.Y)

        Call Hacth_Array2(0 + BV + 30, 0 + BV + 30, DK_ThepChu, "LA.TC", "LA.TC", 2, SLThepChuY, Dai_CTLX, Dai_CTLY, pt.X, pt.Y)


        Call Addline1(BV, Ycc / 2, -300, Ycc / 2, "LA.BT", pt.X, pt.Y)
        Call KyHieuL(BV, Ycc / 2, -300, Ycc / 2, -300 - 0, Ycc / 2 - 0, "LA.DIM", 70, "%%c" & L_Dai & "a" & AG_dai, "2", 70, 0.7, "LA.TEXT", pt.X, pt.Y)

        ' The main-bar total is SL_F1 plus both intermediate counts on two faces each. For
        ' example, SL_F1 = 4, SL_F2 = 1 and SL_F3 = 1 give 8.
        Dim GhiChu As Decimal = SL_F1 + 2 * (SL_F2 + SL_F3)

        Call KyHieuL(BV + 30, Ycc - BV - 30, 0, Ycc + 100, -300, Ycc + 100, "LA.DIM", 70, GhiChu & "%%c" & DK_F1, "1", 70, 0.7, "LA.TEXT", pt.X, pt.Y)


        Call AddDimok(0, -100, Xcc, -100, 0, -250, 0, pt.X, pt.Y)
        Call AddDimok(Xcc + 100, 0, Xcc + 100, Ycc, Xcc + 100 + 150, 0, 90, pt.X, pt.Y)
        Call AddTextok(-100, -500, "%%uCỔ CỘT " & ten_BV, 100, "LA.TEXT", 0.7, 0, pt.X, pt.Y)


        ''ve mat cat A-A
        Dim Vitripbvx, Vitripbvy As Decimal
        ' The elevation is shifted left of the plan by 3000 plus the column width, so a wider
        ' column moves it further away.
        Vitripbvx = pt.X - 3000 - Xcc
        Vitripbvy = pt.Y
        ' Break lines at both ends mark the beam as cut in the elevation.
        Call NetCatY(0, 0, 0, hdam, "LA.KHAC", 30, Vitripbvx, Vitripbvy)
        Call NetCatY(1000 + Xcc, 0, 1000 + Xcc, hdam, "LA.KHAC", 30, Vitripbvx, Vitripbvy)

        Call Addline1(0, 0, 1000 + Xcc, 0, "LA.BT", Vitripbvx, Vitripbvy)
        Call Addline1(0, hdam, 500, hdam, "LA.BT", Vitripbvx, Vitripbvy)
        Call Addline1(500 + Xcc, hdam, 1000 + Xcc, hdam, "LA.BT", Vitripbvx, Vitripbvy)
        Call Addline1(500, hdam, 500, hdam + L1, "LA.BT", Vitripbvx, Vitripbvy)
        Call Addline1(500 + Xcc, hdam, 500 + Xcc, hdam + L1, "LA.BT", Vitripbvx, Vitripbvy)
        Call Addline1(500, hdam + L1, 500 + Xcc, hdam + L1, "LA.KHAC", Vitripbvx, Vitripbvy)
        Call Addline1(500 + Xcc, hdam + L1, 1000 + Xcc, hdam + L1, "LA.KHAC", Vitripbvx, Vitripbvy)

        Call AddDimok(500, -100, 500 + Xcc, -100, 0, -250, 0, Vitripbvx, Vitripbvy)
        Call AddDimok(-100, 0, -100, hdam, -250, 0, 90, Vitripbvx, Vitripbvy)
        Call AddDimok(100, hdam, -100, hdam + L1, -250, 0, 90, Vitripbvx, Vitripbvy)
        Call AddDimok(100, hdam + L1, -100, hdam + L1 + L2, -250, 0, 90, Vitripbvx, Vitripbvy)
        ' This outer dimension covers hdam + L1 and is pushed a further L_chan (150) outward so it
        ' clears the dimensions before it.
        Call AddDimok(-100, 0, -100, hdam + L1, -250 - L_chan, 0, 90, Vitripbvx, Vitripbvy)


        ' Unlike the plan calls, these points are passed already offset by Vitripbvx and
        ' Vitripbvy.
        Call Ve_Thep_Doc_Co_Cot(Vitripbvx + 500 + BV - 250 + 30, Vitripbvy + 30 + BV, Vitripbvx + 500 + BV - 250, Vitripbvy + BV, Vitripbvx + 500 + BV - 50, Vitripbvy + BV, Vitripbvx + 500 + BV, Vitripbvy + BV + 50, Vitripbvx + 500 + BV, Vitripbvy + hdam + L1 + L2, Vitripbvx + 500 + BV - 30, Vitripbvy + hdam + L1 + L2 - 30, "LA.TC", 0, 0.41421123542850447, Vitripbvx + 500 + Xcc / 2, Vitripbvy, Vitripbvx + 500 + Xcc / 2, Vitripbvy + 100)
        Dim Vitri2thep As Decimal = Xcc - 2 * BV
        ' The Integer target rounds the spacing. For example, Xcc = 400, BV = 25 and SLThepChuX =
        ' 3 give 350 / 2 = 175.
        Dim KhoangCach As Integer = Vitri2thep / (SLThepChuX - 1)
        Call Ve_Thep_Doc_Co_Cot_AR(Vitripbvx + 500 + BV - 250 + 30, Vitripbvy + 30 + BV, Vitripbvx + 500 + BV - 250, Vitripbvy + BV, Vitripbvx + 500 + BV - 50, Vitripbvy + BV, Vitripbvx + 500 + BV, Vitripbvy + BV + 50, Vitripbvx + 500 + BV, Vitripbvy + hdam + L1 + L2, Vitripbvx + 500 + BV - 30, Vitripbvy + hdam + L1 + L2 - 30, "LA.TC", 0, 0.41421123542850447, SLThepChuX - 1, KhoangCach)

        ' The stirrup count is also rounded to Integer. For example, hdam = 500, BV = 25, L1 = 700
        ' and AG_dai = 200 give 1175 / 200 = 5.875, which becomes 6.
        Dim SLThepLX As Integer = (hdam - BV + L1) / AG_dai
        Call Ve_Line_Ar(Vitripbvx + 500 + BV, Vitripbvy + BV + 50, Vitripbvx + 500 - BV + Xcc, Vitripbvy + BV + 50, "LA.TD", 0, 0, SLThepLX, AG_dai)

        Dim Vitri4thep As Integer = hdam - BV + L1
        Dim SLToida As Integer = AG_dai
        ' One leader is drawn per stirrup position, stepping by the spacing from 0 up to hdam − BV
        ' + L1. All leaders converge on the same label point.
        For TT As Integer = 0 To Vitri4thep Step SLToida
            Call AddLeader(500 + Xcc - 150, BV + 50 + TT, 500 + Xcc - 150, hdam + 150, 500 + Xcc + 300, hdam + 150, "LA.DIM", Vitripbvx, Vitripbvy)
        Next
        Call KyHieuR(500 + Xcc - 150, BV + 50, 500 + Xcc - 150, hdam + 150, 500 + Xcc + 300, hdam + 150, "LA.DIM", 70, "%%c" & L_Dai & "a" & AG_dai, "2", 70, 0.7, "LA.TEXT", Vitripbvx, Vitripbvy)

        Call KyHieuL(500 + BV, hdam + 400, 200, hdam + 400, 200, hdam + 400, "LA.DIM", 70, GhiChu & "%%c" & DK_F1, "1", 70, 0.7, "LA.TEXT", Vitripbvx, Vitripbvy)
        Call AddLeader(500 + Xcc - BV, hdam + 400, 200, hdam + 400, 200, hdam + 400, "LA.DIM", Vitripbvx, Vitripbvy)

        Call AddTextok(200, -500, "%%uMẶT CẮT CỔ CỘT " & ten_BV, 100, "LA.TEXT", 0.7, 0, Vitripbvx, Vitripbvy)
        Call AddTextok(400, -700, "%%u(Số lượng: " & So_luong & ")", 100, "LA.TEXT", 0.7, 0, Vitripbvx, Vitripbvy)

        ' Each block name is passed to NewProject with the template path before Insert_Block1
        ' inserts it.
        Call NewProject("CAODO", "Data\Template.dwg")
        Call Insert_Block1(1000 + Xcc, 0, "CAODO", Vitripbvx, Vitripbvy)
        ' Level text sits 107 right of and 62 above each level marker. Only the top level,
        ' Cao_do_1, gets the %%p (plus/minus) prefix.
        Call AddTextok(1000 + Xcc + 107, 62, Me.Cao_do_3.Text, 70, "LA.TEXT", 0.7, 0, Vitripbvx, Vitripbvy)
        Call Insert_Block1(1000 + Xcc, hdam, "CAODO", Vitripbvx, Vitripbvy)
        Call AddTextok(1000 + Xcc + 107, hdam + 62, Me.Cao_do_2.Text, 70, "LA.TEXT", 0.7, 0, Vitripbvx, Vitripbvy)
        Call Insert_Block1(1000 + Xcc, hdam + L1, "CAODO", Vitripbvx, Vitripbvy)
        Call AddTextok(1000 + Xcc + 107, hdam + L1 + 62, "%%p" & Me.Cao_do_1.Text, 70, "LA.TEXT", 0.7, 0, Vitripbvx, Vitripbvy)

        Dim Vitri_ThongKe_X, Vitri_ThongKe_Y As Decimal
        ' The schedule is anchored relative to the picked plan point, raised by the full column
        ' height.
        Vitri_ThongKe_X = pt.X - 440 + 150
        Vitri_ThongKe_Y = pt.Y + hdam + L1 + L2 - 320
        Call NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        Call Insert_Block1(-150, 440, "TIEUDE.BTKD", Vitri_ThongKe_X, Vitri_ThongKe_Y)

        ' chia o 
        Call Addline1(-150, 90, -150, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(0, 90, 0, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(100, 90, 100, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(705, 90, 705, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(830, 90, 830, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(1050, 90, 1050, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(1175, 90, 1175, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(1300, 90, 1300, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(1520, 90, 1520, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Call Addline1(1740, 90, 1740, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)

        ' This loop runs once, with i = 0, so it draws only the row lines at y = 0.
        For i As Decimal = 0 To 0 Step 1
            Call Addline1(0, -90 * i, 100, -90 * i, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
            Call Addline1(705, -90 * i, 1740, -90 * i, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)
        Next
        Call Addline1(-150, -90, 1740, -90, "LA.BT", Vitri_ThongKe_X, Vitri_ThongKe_Y)

        'Ten block
        Call AddTextok(-60, -70, ten_BV & " (SL: " & So_luong & ")", 25, "LA.TEXT", 0.7, 90, Vitri_ThongKe_X, Vitri_ThongKe_Y)

        Dim Dai_fa1, Dai_fa_boX, Dai_fa_boY, Moc_dai, SoLuongThep As Decimal

        ' Main bar length is the full height hdam + L1 + L2 less one cover.
        Dai_fa1 = hdam + L1 + L2 - BV
        Call Add_TK_Type5_Ex_MD(Vitri_ThongKe_X, Vitri_ThongKe_Y, 1, 300, Dai_fa1, DK_F1, GhiChu, So_luong)

        Dai_fa_boX = Xcc - 2 * BV
        Dai_fa_boY = Ycc - 2 * BV
        Moc_dai = 60
        ' Stirrup count is the rounded spacing count plus one. For example, hdam + L1 = 1200 and
        ' AG_dai = 200 give 6 + 1 = 7. Math.Round on Decimal rounds a .5 to the even neighbour.
        SoLuongThep = Math.Round((hdam + L1) / AG_dai, 0) + 1
        Call Add_TK_Type13_Ex_MD(Vitri_ThongKe_X, Vitri_ThongKe_Y - 90, 2, Dai_fa_boX, Dai_fa_boY, Moc_dai, L_Dai, SoLuongThep, So_luong)

    End Sub

    Private Sub GroupBox10_Enter(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Marks the link as visited and opens the web page through the shell's default handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://tutorials.example/playlist?list=PLACEHOLDER")
    End Sub

    Private Sub Cao_do_1_TextChanged(sender As Object, e As EventArgs)
        ' Lower levels are derived downward from the top level. For example, Cao_do_1 = 1500, L1 =
        ' 700 and hdam = 500 give 800 and 300. Val reads an empty or non-numeric box as 0, such as
        ' when the top level is cleared mid-edit.
        Me.Cao_do_2.Text = Val(Me.Cao_do_1.Text) - Val(Me.L1cc.Text)
        Me.Cao_do_3.Text = Val(Me.Cao_do_1.Text) - Val(Me.L1cc.Text) - Val(Me.hdamMB.Text)
    End Sub
End Class
