' Turns the numbers typed on this form into an AutoCAD drawing in one click handler: a plan of a
' rectangular section with its bar field, an elevation section placed to its left with dimensions
' and level marks, and a two-row schedule table. The handler reads every text box into Decimals
' first, hides the form, asks for an insertion point, and then places everything as offsets from
' that point through the imported drawing helpers. A second handler keeps two lower level boxes in
' step with the top level, and the drawing reads those boxes directly for its level marks.
Imports vallavan.molDraw_ORG
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    Private Sub VE_CO_COT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VE_CO_COT.Click
        Call Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Call Create_Dim_Style_Sub()
        ' Only ten_cc1 is a String; every name after it up to As Decimal shares that Decimal type.
        Dim ten_cc1 As String, So_luong_cc1, Xcc1, Ycc1, norlazo_ve1, SL_fa11, DK_fa11, SL_fa21, DK_fa21, SL_fa31, DK_fa31, DK_fa_dai1, A_fa_dai1, Hdam1, L_cc1, L_cc11 As Decimal
        ' Text converts to Decimal implicitly, so an empty or non-numeric box raises a conversion
        ' error here, before the error trap further down is set and while the form is still
        ' visible.
        ten_cc1 = ten_CC.Text
        So_luong_cc1 = So_luong_CC.Text
        Xcc1 = Xcc.Text
        Ycc1 = Ycc.Text
        norlazo_ve1 = norlazo_ve.Text
        SL_fa11 = SL_fa1.Text
        DK_fa11 = DK_fa1.Text
        SL_fa21 = SL_fa2.Text
        DK_fa21 = DK_fa2.Text
        SL_fa31 = SL_fa3.Text
        DK_fa31 = DK_fa3.Text
        DK_fa_dai1 = DK_fa_dai.Text
        A_fa_dai1 = A_fa_dai.Text
        Hdam1 = hdamMB.Text
        L_cc1 = L1cc.Text
        L_cc11 = L2cc.Text
        Dim Cao_do_cm As Decimal = 150
        ' The form is hidden so the user can pick in the drawing; it is shown again only on the
        ' error path, so after a successful drawing it stays hidden.
        Me.Hide()
        ' From here on, any failing statement stops drawing and the user is warned.
        On Error GoTo Loi_Ve_Co_Cot
        ' Every plan-view call below takes coordinates relative to the picked point pt, passed as
        ' its last two arguments.
        Call ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt bản vẽ cổ cột"})
        Call Addline1(0, 0, 0, Ycc1, "LA.BT", pt.X, pt.Y)
        Call Addline1(0, Ycc1, Xcc1, Ycc1, "LA.BT", pt.X, pt.Y)
        Call Addline1(Xcc1, Ycc1, Xcc1, 0, "LA.BT", pt.X, pt.Y)
        Call Addline1(Xcc1, 0, 0, 0, "LA.BT", pt.X, pt.Y)
        Call VeDaiHCN(0, 0, Xcc1, Ycc1, "LA.TD", 2, norlazo_ve1, pt.X, pt.Y)
        Dim dddc As Decimal = 18
        ' Each count adds the two corner bars to the bars entered for that side, so SL_fa31 = 3
        ' gives cdd = 5; the two grid calls then swap the pairs (cdd, 2) and (2, cdda) over the
        ' same X2 by Y2 field.
        Dim cdd As Decimal = 2 + SL_fa31
        Dim cdda As Decimal = 2 + SL_fa21
        ' The bar field is inset by cover plus 30 on each side. For example, Xcc1 = 400 and
        ' norlazo_ve1 = 25 give X2 = 400 - 110 = 290.
        Dim X2 As Decimal = Xcc1 - 2 * (norlazo_ve1 + 30)
        Dim Y2 As Decimal = Ycc1 - 2 * (norlazo_ve1 + 30)
        Call Hacth_Array2(0 + norlazo_ve1 + 30, 0 + norlazo_ve1 + 30, dddc, "LA.TC", "LA.TC", cdd, 2, X2, Y2, pt.X, pt.Y)
        Call Hacth_Array2(0 + norlazo_ve1 + 30, 0 + norlazo_ve1 + 30, dddc, "LA.TC", "LA.TC", 2, cdda, X2, Y2, pt.X, pt.Y)
        Call Addline1(norlazo_ve1, Ycc1 / 2, -300, Ycc1 / 2, "LA.BT", pt.X, pt.Y)
        Call KyHieuL(norlazo_ve1, Ycc1 / 2, -300, Ycc1 / 2, -300, Ycc1 / 2, "LA.DIM", 70, "%%c" & DK_fa_dai1 & "a" & A_fa_dai1, "2", 70, 0.7, "LA.TEXT", pt.X, pt.Y)
        '----------------------------------
        Dim Tp As Decimal = SL_fa11 + 2 * (SL_fa21 + SL_fa31)
        Call KyHieuL(norlazo_ve1 + 30, Ycc1 - norlazo_ve1 - 30, 0, Ycc1 + 100, -300, Ycc1 + 100, "LA.DIM", 70, Tp & "%%c" & DK_fa11, "1", 70, 0.7, "LA.TEXT", pt.X, pt.Y)
        Call AddDimSXC(0, -100, Xcc1, -100, 0, -250, 0, pt.X, pt.Y)
        Call AddDimSXC(Xcc1 + 100, 0, Xcc1 + 100, Ycc1, Xcc1 + 100 + 150, 0, 90, pt.X, pt.Y)
        Call AddTextSXC(-100, -500, "%%uCỔ CỘT " & ten_cc1, 100, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        'Ve mat cat co cot
        Dim X_Start_Point As Decimal = pt.X - 3000 - Xcc1
        Dim Y_Start_Point As Decimal = pt.Y
        ' The section is a lower band Hdam1 high spanning 0 to 1000 + Xcc1, with a part of width
        ' Xcc1 from x = 500 rising L_cc1 above it.
        Call NetCatY(0, 0, 0, Hdam1, "LA.KHAC", 30, X_Start_Point, Y_start_point)
        Call NetCatY(1000 + Xcc1, 0, 1000 + Xcc1, Hdam1, "LA.KHAC", 30, X_Start_Point, Y_start_point)
        Call Addline1(0, 0, 1000 + Xcc1, 0, "LA.BT", X_Start_Point, Y_start_point)
        Call Addline1(0, Hdam1, 500, Hdam1, "LA.BT", X_Start_Point, Y_start_point)
        Call Addline1(500 + Xcc1, Hdam1, 1000 + Xcc1, Hdam1, "LA.BT", X_Start_Point, Y_start_point)
        Call Addline1(500, Hdam1, 500, Hdam1 + L_cc1, "LA.BT", X_Start_Point, Y_start_point)
        Call Addline1(500 + Xcc1, Hdam1, 500 + Xcc1, Hdam1 + L_cc1, "LA.BT", X_Start_Point, Y_start_point)
        Call Addline1(500, Hdam1 + L_cc1, 500 + Xcc1, Hdam1 + L_cc1, "LA.KHAC", X_Start_Point, Y_start_point)
        Call Addline1(500 + Xcc1, Hdam1 + L_cc1, 1000 + Xcc1, Hdam1 + L_cc1, "LA.KHAC", X_Start_Point, Y_start_point)
        Call AddDimSXC(500, -100, 500 + Xcc1, -100, 0, -250, 0, X_Start_Point, Y_start_point)
        Call AddDimSXC(-100, 0, -100, Hdam1, -250, 0, 90, X_Start_Point, Y_start_point)
        Call AddDimSXC(100, Hdam1, -100, Hdam1 + L_cc1, -250, 0, 90, X_Start_Point, Y_start_point)
        Call AddDimSXC(100, Hdam1 + L_cc1, -100, Hdam1 + L_cc1 + L_cc11, -250, 0, 90, X_Start_Point, Y_start_point)
        ' This overall height dimension is pushed out by a further Cao_do_cm so it clears the
        ' stacked height dimensions above.
        Call AddDimSXC(-100, 0, -100, Hdam1 + L_cc1, -250 - Cao_do_cm, 0, 90, X_Start_Point, Y_start_point)
        Dim Chieu_dai_ct_len As Decimal = 30
        ' Unlike the calls around it, this call and the next take absolute coordinates that
        ' already include X_Start_Point and Y_Start_Point; Chieu_dai_ct_len sets the 30-unit
        ' offset used at both ends.
        Call ve_Thep_Doc_Co_Cot(500 + X_Start_Point + norlazo_ve1 - 250 + Chieu_dai_ct_len, Y_Start_Point + Chieu_dai_ct_len + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1 - 250, Y_Start_Point + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1 - 50, Y_Start_Point + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1, Y_Start_Point + norlazo_ve1 + 50, 500 + X_Start_Point + norlazo_ve1, Y_Start_Point + Hdam1 + L_cc1 + L_cc11, 500 + X_Start_Point + norlazo_ve1 - Chieu_dai_ct_len, Y_Start_Point + Hdam1 + L_cc1 + L_cc11 - Chieu_dai_ct_len, "LA.TC", 0, 0.41421123542850447, 500 + X_Start_Point + Xcc1 / 2, Y_Start_Point, 500 + X_Start_Point + Xcc1 / 2, Y_Start_Point + 100)
        Dim X_Ngan As Decimal = Xcc1 - 2 * norlazo_ve1
        ' Assigning to Int32 rounds half to even. For example, Xcc1 = 400, norlazo_ve1 = 25 and cdd =
        ' 5 give 350 / 4 = 87.5, which becomes 88.
        Dim SL_Doan As Int32 = X_Ngan / (cdd - 1)
        ' Passes cdd - 1, the number of gaps between cdd bars, together with the rounded spacing
        ' held in SL_Doan.
        Call ve_Thep_Doc_Co_Cot_AR(500 + X_Start_Point + norlazo_ve1 - 250 + Chieu_dai_ct_len, Y_Start_Point + Chieu_dai_ct_len + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1 - 250, Y_Start_Point + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1 - 50, Y_Start_Point + norlazo_ve1, 500 + X_Start_Point + norlazo_ve1, Y_Start_Point + norlazo_ve1 + 50, 500 + X_Start_Point + norlazo_ve1, Y_Start_Point + Hdam1 + L_cc1 + L_cc11, 500 + X_Start_Point + norlazo_ve1 - Chieu_dai_ct_len, Y_Start_Point + Hdam1 + L_cc1 + L_cc11 - Chieu_dai_ct_len, "LA.TC", 0, 0.41421123542850447, (cdd - 1), SL_Doan)
        '-----------------------
        Dim SL_AR As Int32 = (Hdam1 - norlazo_ve1 + L_cc1) / A_fa_dai1
        Call Ve_Line_Ar(500 + X_Start_Point + norlazo_ve1, Y_Start_Point + norlazo_ve1 + 50, 500 + X_Start_Point - norlazo_ve1 + Xcc1, Y_Start_Point + norlazo_ve1 + 50, "LA.TD", 0, 0, SL_AR, A_fa_dai1)
        ' With the same numbers i runs 0, 200, up to 1000, so six leaders are drawn, one per tie
        ' height starting at norlazo_ve1 + 50, all ending at the same corner point.
        For i As Integer = 0 To Hdam1 - norlazo_ve1 + L_cc1 Step A_fa_dai1
            Call AddLeader(500 + Xcc1 - 150, norlazo_ve1 + 50 + i, 500 + Xcc1 - 150, Hdam1 + 150, 500 + Xcc1 + 300, Hdam1 + 150, "LA.DIM", X_Start_Point, Y_Start_Point)
        Next
        ' The label reuses the first leader's points, so its text sits where all the leaders meet.
        Call KyHieuR(500 + Xcc1 - 150, norlazo_ve1 + 50, 500 + Xcc1 - 150, Hdam1 + 150, 500 + Xcc1 + 300, Hdam1 + 150, "LA.DIM", 70, "%%c" & DK_fa_dai1 & "a" & A_fa_dai1, "2", 70, 0.7, "LA.TEXT", X_Start_Point, Y_Start_Point)
        Call KyHieuL(500 + norlazo_ve1, Hdam1 + 400, 0 + 200, Hdam1 + 400, 200, Hdam1 + 400, "LA.DIM", 70, Tp & "%%c" & DK_fa11, "1", 70, 0.7, "LA.TEXT", X_Start_Point, Y_Start_Point)
        Call AddLeader(500 + Xcc1 - norlazo_ve1, Hdam1 + 400, 200, Hdam1 + 400, 200, Hdam1 + 400, "LA.DIM", X_Start_Point, Y_Start_Point)
        Call AddTextSXC(200, -500, "%%uMẶT CẮT CỔ CỘT " & ten_cc1, 100, "LA.TEXT", 0.7, 0, X_Start_Point, Y_Start_Point)
        Call AddTextSXC(400, -700, "%%u(Số lượng: " & So_luong_cc1 & ")", 100, "LA.TEXT", 0.7, 0, X_Start_Point, Y_Start_Point)
        ' The CAODO block is brought in from the template before it is inserted; the three marks
        ' sit at the base, at Hdam1 and at Hdam1 + L_cc1 and show Cao_do_3, Cao_do_2 and Cao_do_1,
        ' the last prefixed with %%p, the AutoCAD plus-minus code.
        Call NewProject("CAODO", "Data\Template.dwg")
        Call Insert_Block1(1000 + Xcc1, 0, "CAODO", X_Start_Point, Y_Start_Point)
        Call AddTextSXC(1000 + Xcc1 + 107, 62, Cao_do_3.Text, 70, "LA.TEXT", 0.7, 0, X_Start_Point, Y_Start_Point)
        Call Insert_Block1(1000 + Xcc1, Hdam1, "CAODO", X_Start_Point, Y_Start_Point)
        Call AddTextSXC(1000 + Xcc1 + 107, Hdam1 + 62, Cao_do_2.Text, 70, "LA.TEXT", 0.7, 0, X_Start_Point, Y_Start_Point)
        Call Insert_Block1(1000 + Xcc1, Hdam1 + L_cc1, "CAODO", X_Start_Point, Y_Start_Point)
        Call AddTextSXC(1000 + Xcc1 + 107, Hdam1 + L_cc1 + 62, "%%p" & Cao_do_1.Text, 70, "LA.TEXT", 0.7, 0, X_Start_Point, Y_Start_Point)
        'Ve Tieu Chuan
        '----------------------------------
        Dim Xts As Decimal = pt.X - 440 + 150
        Dim Yts As Decimal = pt.Y + Hdam1 + L_cc1 + L_cc11 - 320
        Call NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        Call Insert_Block1(-150, 440, "TIEUDE.BTKD", Xts, Yts)
        ' These ten verticals split one 180-unit row, from y = 90 to y = -90, into the table
        ' columns.
        Call Addline1(-150, 90, -150, -90, "LA.BT", Xts, Yts)
        Call Addline1(0, 90, 0, -90, "LA.BT", Xts, Yts)
        Call Addline1(100, 90, 100, -90, "LA.BT", Xts, Yts)
        Call Addline1(705, 90, 705, -90, "LA.BT", Xts, Yts)
        Call Addline1(830, 90, 830, -90, "LA.BT", Xts, Yts)
        Call Addline1(1050, 90, 1050, -90, "LA.BT", Xts, Yts)
        Call Addline1(1175, 90, 1175, -90, "LA.BT", Xts, Yts)
        Call Addline1(1300, 90, 1300, -90, "LA.BT", Xts, Yts)
        Call Addline1(1520, 90, 1520, -90, "LA.BT", Xts, Yts)
        Call Addline1(1740, 90, 1740, -90, "LA.BT", Xts, Yts)
        ' The loop runs once with i = 0, so it draws only the mid-row lines at y = 0 between 0 and
        ' 100 and between 705 and 1740.
        For i As Decimal = 0 To 0 Step 1
            Call Addline1(0, -90 * i, 100, -90 * i, "LA.BT", Xts, Yts)
            Call Addline1(705, -90 * i, 1740, -90 * i, "LA.BT", Xts, Yts)
        Next
        Call Addline1(-150, -90, 1740, -90, "LA.BT", Xts, Yts)
        ' Rotated 90 degrees so the name and count read up the first column.
        Call AddTextSXC(-150 + 90, -160 + 90, ten_cc1 & " (SL: " & So_luong_cc1 & ")", 25, "LA.TEXT", 0.7, 90, Xts, Yts)
        Dim So_luong_dam As Decimal = So_luong_cc1
        Dim Duong_Kinh_Ch As Decimal = 0.00000616537558266997D
        ' Bar length is the full height less one cover, so 700 + 500 + 300 - 25 gives 1475, passed
        ' with the extra 300 as separate arguments to the row 1 entry.
        Dim KC_dai_thep_cc_dai As Decimal = Hdam1 + L_cc1 + L_cc11 - norlazo_ve1
        Dim R0, R3, R4, R7 As Decimal
        R3 = DK_fa11
        R4 = KC_dai_thep_cc_dai + 300
        R7 = Tp
        R0 = R7 * So_luong_dam
        Dim R1 As Decimal = R0 * R4
        Dim D2 As Decimal = Math.Round(R1 * Duong_Kinh_Ch * (R3 ^ 2), 2)
        Call Add_TK_Type5_Ex_MD(Xts, Yts, 1, 300, KC_dai_thep_cc_dai, R3, R7, So_luong_dam)
        '---------- Con thep dai --------------
        '-------------------------------------
        Dim Dai_CM_Ct As Decimal = Xcc1 - (2 * norlazo_ve1)
        Dim Rong_CM_Ct As Decimal = Ycc1 - (2 * norlazo_ve1)
        Dim DK_Thep_Cai As Decimal = 60
        Dim DK_Thep_Dai As Decimal = DK_fa_dai1
        Dim Tong_chu_vi_ngang As Decimal = ((Dai_CM_Ct + Rong_CM_Ct) * 2) + (DK_Thep_Cai * 2)
        ' The count spans Hdam1 + L_cc1 without subtracting cover, rounded half to even and plus
        ' one, so 1200 / 200 = 6 gives 7.
        Dim Tong_So_Luong_Thep_dai As Decimal = (Math.Round(((Hdam1 + L_cc1) / A_fa_dai1), 0)) + 1
        Dim R22 As Decimal = Tong_So_Luong_Thep_dai * So_luong_dam
        Dim R23 As Decimal = R22 * Tong_chu_vi_ngang
        Dim D3 As Decimal = Math.Round(R23 * Duong_Kinh_Ch * (DK_Thep_Dai ^ 2), 2)
        ' Row 2 is placed at Yts - 90, half the 180-unit row height below row 1.
        Call Add_TK_Type13_Ex_MD(Xts, Yts - 90, 2, Dai_CM_Ct, Rong_CM_Ct, DK_Thep_Cai, DK_Thep_Dai, Tong_So_Luong_Thep_dai, So_luong_dam)
        ' Leaves before the handler label so a successful drawing skips the message.
        Exit Sub
Loi_Ve_Co_Cot:
        ' Err.Description carries the message of whatever failed after the trap was set.
        MsgBox("Không thể vẽ cổ cột: " & Err.Description, MsgBoxStyle.Exclamation)
        Me.Show()
    End Sub

    Private Sub GroupBox10_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox10.Enter

    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link visited, then opens the address through the system's default handler.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://tutorials.example/playlist")
    End Sub

    ''' <summary>
    ''' Runs only when Cao_do_1 changes, not when L1cc or hdamMB change; any non-numeric box leaves
    ''' the two derived levels untouched.
    ''' </summary>
    Private Sub Cao_do_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cao_do_1.TextChanged
        If Not IsNumeric(Cao_do_1.Text) OrElse Not IsNumeric(L1cc.Text) OrElse Not IsNumeric(hdamMB.Text) Then Exit Sub
        ' The strings are subtracted as numbers, so 3000, 500 and 700 give Cao_do_2 = 2500 and
        ' Cao_do_3 = 1800, the texts shown at the lower marks of the drawing.
        Cao_do_2.Text = Cao_do_1.Text - L1cc.Text
        Cao_do_3.Text = Cao_do_1.Text - L1cc.Text - hdamMB.Text
    End Sub

End Class
