' Reads section sizes, bar data and a list of column positions from the form, asks the user for a
' base point in AutoCAD, and draws three things around that point: a cross-section at pt, a bar
' schedule table 1000 units to its right, and a longitudinal elevation to its left built from the
' rows of Liv_MB. All three parts share the form-level values (Lm, Bm, B1, h1, h2, HD, BD, CDM,
' the Fi_/A_/SL_ bar fields and pt), which are set once at the start and only read afterwards.
' Three check boxes (cb_3_Lop2, cb_4_Lop2, cbThepBoSung) switch optional bar sets on, and the same
' eight-way If chain is repeated in each part so that the circled numbers 5 to 8 in the drawing
' follow the same order as schedule rows 5 to 8. The order is fixed: save settings, set up the
' drawing environment and dimension style, parse inputs, hide the form, pick the point, draw, then
' close the form.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in one pass with no loop back. A list with no rows stops it before the form is hidden.
    ''' Every later step reads the fields filled in the parse block, so that block must stay ahead
    ''' of any drawing call.
    ''' </summary>
    Private Sub btnVe_Click_1(sender As Object, e As EventArgs)

        ' Saving happens before the empty-list check, so the form's values are stored even when
        ' the handler exits early without drawing.
        RegistryHelper_lanhto.SaveAllSettings("sxCAD\mong_bang", Me)
        'tim toa do diem chen   
        Khoi_Tao_Moi_Truong_Do_Hoa()
        ' Both setup calls run once, before any entity is created in this handler. Drawing calls
        ' added later in the method keep that order.
        Create_Dim_Style_Sub()
        'tim toa do diem chen   
        If Liv_MB.Items.Count > 0 Then
            ' Lm comes from column 2 of the last list row. The elevation loop uses that same value
            ' as the full length, and a row whose column 2 equals it is treated as the right end.
            ' The value is also written back into txtL.
            Lm = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString())
            txtL.Text = Lm
        Else
            ' No rows means there is no length to draw. The message is shown and the handler
            ' returns while the form is still visible, so nothing reaches the drawing.
            MsgBox("Chưa có thông tin chiều dài móng!", , "Thông báo")
            Exit Sub
        End If
        '_______________________________________________________
        Bm = txtB.Text
        ' These plain assignments rely on implicit string-to-number conversion, and so do the
        ' CInt/CDec calls below. They run before On Error Resume Next, so a box holding
        ' non-numeric text raises an exception out of the handler before the form hides or
        ' anything is drawn.
        B1 = txtB1.Text
        h1 = txtH1.Text
        h2 = txtH2.Text
        HD = txtHD.Text
        BD = txtBD.Text
        CDM = txtCDM.Text
        ' C is the extra offset that pushes each overall dimension beyond its chain of part
        ' dimensions. For example, the vertical parts sit at pt.X - 400 and the overall height at
        ' pt.X - 550.
        Dim C As Decimal = 150
        '_______________________________________________________

        TenCauKien = txtTenCauKien.Text
        ' SoLuong multiplies every per-piece count in the schedule and is printed in both titles
        ' and in the table's side label.
        SoLuong = CInt(txtSoLuong.Text)
        '_______________________________________________________
        Fi_1 = CDec(txtFi_1.Text)
        ' Each Fi_n/A_n pair shows up in labels as "%%c" & Fi & "a" & A. In the schedule, A
        ' divides a length to give a count: for example, 6600 / 200 gives 33 pieces.
        A_1 = CDec(txtA_1.Text)
        Fi_2 = CDec(txtFi_2.Text)
        A_2 = CDec(txtA_2.Text)

        ' The SL_ values are used in two ways: as the number of circles in a row of the section,
        ' and as the per-copy bar count in the schedule. Where they drive circle arrays they are
        ' passed through CInt.
        SL_3_1 = CDec(txtSL_3_1.Text)
        Fi_3_1 = CDec(txtFi_3_1.Text)
        SL_3_2 = CDec(txtSL_3_2.Text)
        Fi_3_2 = CDec(txtFi_3_2.Text)

        SL_4_1 = CDec(txtSL_4_1.Text)
        Fi_4_1 = CDec(txtFi_4_1.Text)
        SL_4_2 = CDec(txtSL_4_2.Text)
        Fi_4_2 = CDec(txtFi_4_2.Text)

        ' Fi_5/A_5 belong to the closed loops drawn around the stem and to the schedule row marked
        ' "D". SL_6/Fi_6 and Fi_7/A_7 are drawn and scheduled only when cbThepBoSung is checked.
        Fi_5 = CDec(txtFi_5.Text)
        A_5 = CDec(txtA_5.Text)

        SL_6 = CDec(txtSL_6.Text)
        Fi_6 = CDec(txtFi_6.Text)

        Fi_7 = CDec(txtFi_7.Text)
        A_7 = CDec(txtA_7.Text)

        '_______________________________________________________
        Me.Hide()
        ' From here to the end, a runtime error skips only the failing statement and execution
        ' carries on. A failed call leaves that entity or value out, but the rest is still drawn
        ' and the form still closes.
        On Error Resume Next
        ' pt, filled by this pick, is the base for the cross-section. The table and the elevation
        ' are placed at fixed offsets from it.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt móng"})
        ' C_Lot is both the depth of the hatched band under the base and how far that band
        ' overhangs each side. The band runs from pt.X - 100 to pt.X + Bm + 100.
        Dim C_Lot As Integer = 100
        '-Ve Mat cat _____________________________________________________

        '_____________________________________________________________
        AddPolyline6(pt.X + 0, pt.Y + 0, pt.X - C_Lot, pt.Y + 0, pt.X - C_Lot, pt.Y - C_Lot, pt.X + Bm + C_Lot, pt.Y - C_Lot, pt.X + Bm + C_Lot, pt.Y + 0, pt.X + Bm, pt.Y + 0, "LA.KHAC", 0)
        'tạo hatch cho mớp bê tông_____________________________________________________________
        HacthPL4(pt.X - C_Lot, pt.Y, pt.X + Bm + C_Lot, pt.Y, pt.X + Bm + C_Lot, pt.Y - C_Lot, pt.X - C_Lot, pt.Y - C_Lot)
        '_____________________________________________________________
        VeDoanThang(Bm, 0, 0, 0, "LA.BT", pt.X, pt.Y)
        ' Offsets are given relative to pt, which is passed as the last two arguments. The outline
        ' is a base Bm wide with vertical sides h1 high, sloping up to a stem BD wide centred at
        ' Bm - B1, which rises to HD. For example, Bm = 1200, B1 = 600 and BD = 300 put the stem
        ' faces at 450 and 750, with slopes from (0, h1) to (450, h1 + h2) and from (1200, h1) to
        ' (750, h1 + h2).
        VeDoanThang(0, 0, 0, h1, "LA.BT", pt.X, pt.Y)
        VeDoanThang(Bm, 0, Bm, h1, "LA.BT", pt.X, pt.Y)
        VeDoanThang(0, h1, (Bm - B1 - BD / 2), h1 + h2, "LA.BT", pt.X, pt.Y)
        VeDoanThang(Bm, h1, (Bm - B1 + BD / 2), h1 + h2, "LA.BT", pt.X, pt.Y)
        VeDoanThang((Bm - B1 - BD / 2), h1 + h2, (Bm - B1 - BD / 2), HD, "LA.BT", pt.X, pt.Y)
        VeDoanThang((Bm - B1 + BD / 2), h1 + h2, (Bm - B1 + BD / 2), HD, "LA.BT", pt.X, pt.Y)
        VeDoanThang((Bm - B1 - BD / 2), HD, (Bm - B1 + BD / 2), HD, "LA.BT", pt.X, pt.Y)


        ' The dashed line runs through the stem centre at Bm - B1, from 250 below the base to 650
        ' above the top, so it clears both the hatched band and the stem-width dimension.
        VeDoanThang((Bm - B1), -C_Lot - 150, (Bm - B1), HD + 150 + 500, "LA.DUT", pt.X, pt.Y) '' Ve dan duong len dinh

        '______________________________________________________
        'Ve dim ky thuoc ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        've khung bt
        '---------------------------------------------------------------------------------------
        Polyline4_BT(pt.X + 70, pt.Y + 60, pt.X + 30, pt.Y + 30, pt.X + Bm - 30, pt.Y + 30, pt.X + Bm - 70, pt.Y + 60, "LA.TC", 0)
        '---------------------------------------------------------------------------------------
        've thep tron
        Dim L1_1 As Integer = ((Bm - 80 - B1 - BD / 2) / 200) + 1
        ' The left row of circles runs from x = 80 up to the left stem face, 200 apart. The count
        ' is converted to Integer, which rounds: Bm = 1200, B1 = 600, BD = 300 gives (1200 - 80 -
        ' 600 - 150) / 200 = 1.85, plus 1 = 2.85, so 3 circles. Each array is drawn twice, hatched
        ' and as outlines.
        VeDuongTron_Hacth_Array(pt.X + 80, pt.Y + 45, 15, "LA.TC", 0, 0, L1_1, 200)
        VeDuongTron_Array(pt.X + 80, pt.Y + 45, 15, "LA.TC", 0, 0, L1_1, 200)
        '---------------------------------------------------------------------------------------
        've thep tron trai number
        Dim L1_2 As Integer = ((B1 - BD / 2 - 80) / 200) + 1
        ' The right row starts at the right stem face, Bm - B1 + BD / 2. Its count is ((B1 - BD/2
        ' - 80) / 200) + 1, rounded; with B1 = 600 and BD = 300 that is 2.85, giving 3.
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 + BD / 2, pt.Y + 45, 15, "LA.TC", 0, 0, L1_2, 200)
        VeDuongTron_Array(pt.X + Bm - B1 + BD / 2, pt.Y + 45, 15, "LA.TC", 0, 0, L1_2, 200)
        '---------------------------------------------------------------------------------------
        've kí hieu
        'thep 6a200 phia tren
        '--------------------------------
        AddLeader3(pt.X + 80, pt.Y + 45, pt.X + 80, pt.Y - 220, pt.X + 80 + 380, pt.Y - 220, "LA.DIM")
        ' Both leaders end at the same elbow and tail, so two circles share one label. The label
        ' shows Fi_2 at A_2 and carries the number 2, written next to a circle at the tail end.
        AddLeader3(pt.X + 280, pt.Y + 45, pt.X + 80, pt.Y - 220, pt.X + 80 + 380, pt.Y - 220, "LA.DIM")
        'ky hieu
        Addtext(pt.X + 80 + 67, pt.Y - 207, 70, "%%c" & Fi_2 & "a" & A_2, "LA.TEXT", 0.7)
        Addtext(pt.X + 80 + 439, pt.Y - 258, 70, "2", "LA.TEXT", 0.7)
        AddCircle(pt.X + 530, pt.Y - 220, 70, "LA.KHAC")
        '---------------------------------------------------------------------------------------
        'thep 6a200 phia tren left
        AddLeader3(pt.X + Bm - 130, pt.Y + 30, pt.X + Bm - 130, pt.Y - 220, pt.X + Bm - 130 - 315, pt.Y - 220, "LA.DIM")
        'ky hieu
        Addtext(pt.X + Bm - 425, pt.Y - 220 + 15, 70, "%%c" & Fi_1 & "a" & A_1, "LA.TEXT", 0.7)
        ' The leader on the right half is labelled with Fi_1 at A_1 and number 1. The texts are
        ' offset by fixed amounts from the leader tail at Bm - 445.
        Addtext(pt.X + Bm - 522, pt.Y - 220 - 43, 70, "1", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - 515, pt.Y - 220, 70, "LA.KHAC")
        '---------------------------------------------------------------------------------------
        've thep doc
        Dim TGD2 As Double = 30
        ' TGD2 is the inset of the stem loop from the concrete faces. With s = Bm - B1 - BD/2 and
        ' e = Bm - B1 + BD/2, the eight points run (s+30, 60), (s+30, HD-60), (s+60, HD-30),
        ' (e-60, HD-30), (e-30, HD-60), (e-30, 60), (e-60, 30) and (s+60, 30): a rectangle with
        ' 30-unit chamfered corners.
        Dim D51 As Double = Bm - B1 - BD / 2 + TGD2
        Dim D52 As Double = 2 * TGD2
        '---------------------------------------------------------------------------------------
        Dim D61 As Double = Bm - B1 - BD / 2 + TGD2
        Dim D62 As Double = HD - 2 * TGD2
        Dim D63 As Double = Bm - B1 - BD / 2 + 2 * TGD2
        Dim D64 As Double = HD - TGD2
        '---------------------------------------------------------------------------------------
        Dim D71 As Double = Bm - B1 + BD / 2 - 2 * TGD2
        Dim D72 As Double = HD - TGD2
        Dim D73 As Double = Bm - B1 + BD / 2 - TGD2
        Dim D74 As Double = HD - 2 * TGD2
        Dim D75 As Double = Bm - B1 + BD / 2 - TGD2
        Dim D76 As Double = 2 * TGD2
        '---------------------------------------------------------------------------------------
        Dim D81 As Double = Bm - B1 + BD / 2 - 2 * TGD2
        Dim D82 As Double = TGD2
        Dim D83 As Double = Bm - B1 - BD / 2 + 2 * TGD2
        ' In the last argument of the call below, TGD2 cancels out, so the value is about -1.4142
        ' / 3.4142 = -0.4142 whatever the inset is. The same expression recurs with TGD3 to TGD6
        ' and FIT11.
        Dim D84 As Double = TGD2
        '---------------------------------------------------------------------------------------
        AddPolylinedai(pt.X + D51, pt.Y + D52, pt.X + D61, pt.Y + D62, pt.X + D63, pt.Y + D64, pt.X + D71, pt.Y + D72, pt.X + D73, pt.Y + D74, pt.X + D75, pt.Y + D76, pt.X + D81, pt.Y + D82, pt.X + D83, pt.Y + D84, "LA.TD", 2, -(TGD2 / 3.4142) / (TGD2 / 1.4142))
        '---------------------------------------------------------------------------------------
        '   phuong1_____________________________________________________________
        '_____________________________________________________________
        AddDim(pt.X - 250, pt.Y - C_Lot, pt.X - 250, pt.Y, pt.X - 250 - 150, pt.Y, 90)
        ' The vertical chain stands at x = pt.X - 250 with angle 90. It covers the C_Lot band,
        ' then h1, then h2, then the rest up to HD. For example, HD = 900, h1 = 300 and h2 = 200
        ' give 100, 300, 200 and 400.
        AddDim(pt.X - 250, pt.Y, pt.X - 250, pt.Y + h1, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y + h1, pt.X - 250, pt.Y + h1 + h2, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y + h1 + h2, pt.X - 250, pt.Y + HD, pt.X - 250 - 150, pt.Y, 90)

        ' This overall height dimension spans 0 to HD and is pushed C further left than the chain,
        ' so the two lines do not overlap.
        AddDim(pt.X - 250, pt.Y, pt.X - 250, pt.Y + HD, pt.X - 250 - C - 150, pt.Y, 90)        ''Ky thuoc day cot phia tren

        ' The horizontal chain at y = pt.Y - 250 covers the left overhang, 0 to Bm - B1, Bm - B1
        ' to Bm, and the right overhang. The overall Bm below it is pushed a further C down.
        AddDim(pt.X - C_Lot, pt.Y - 250, pt.X, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)

        AddDim(pt.X, pt.Y - 250, pt.X + Bm - B1, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X + Bm - B1, pt.Y - 250, pt.X + Bm, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X + Bm, pt.Y - 250, pt.X + Bm + C_Lot, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X, pt.Y - 250, pt.X + Bm, pt.Y - 250, pt.X, pt.Y - 250 - 150 - C, 0)         ''Ky thuoc day cot phia duoi

        ' The stem width BD is dimensioned 150 above the top of the stem, below the top end of the
        ' dashed centre line.
        AddDim(pt.X + Bm - B1 - BD / 2, pt.Y + HD + 150, pt.X + Bm - B1 + BD / 2, pt.Y + HD + 150, pt.X, pt.Y + HD + 150 + 150, 0)
        'Ve mat bang
        NewProject("CAODO", "Data\Template.dwg")
        ' NewProject is called with the block name and the template before the first Insert_Block1
        ' of that name. The markers at (Bm, 0) and (Bm, HD) are labelled "-CDM" and "-(CDM - HD)";
        ' CDM = 1500 and HD = 500 give "-1500" and "-1000".
        Insert_Block1(Bm, 0, "CAODO", pt.X, pt.Y)
        Addtext(pt.X + Bm + 107, pt.Y + 62, 70, "-" & CDM, "LA.TEXT", 0.7)
        Insert_Block1(Bm, HD, "CAODO", pt.X, pt.Y)
        Addtext(pt.X + Bm + 107, pt.Y + HD + 62, 70, "-" & (CDM - HD), "LA.TEXT", 0.7)
        '_____________________________________________________________

        'thep phân tán số 3__________________________________________________
        'lop duoi__________________________________________________
        Dim Ltang As Integer
        ' Ltang spreads SL_3_1 circles from s + 55 to about e - 55. With BD = 300 and SL_3_1 = 4:
        ' (300 - 110) / 3 = 63.3, stored as 63, so the circles sit at s+55, s+118, s+181 and
        ' s+244. With SL_3_1 = 1 the divisor is zero, the statement fails and is skipped, and
        ' Ltang stays 0.
        Ltang = ((BD - (2 * TGD2 + 50)) / (SL_3_1 - 1))
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD - TGD2 - 25, 20, "LA.TC", 0, 0, CInt(SL_3_1), Ltang)
        VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD - TGD2 - 25, 20, "LA.TC", 0, 0, CInt(SL_3_1), Ltang)
        '---------------------------------------------------------------------------------------
        'ke can
        AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + HD - 55, pt.X + Bm - B1 - BD / 2 - 32, pt.Y + HD + 115, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD + 115, "LA.DIM")
        ' The top row is labelled as count and diameter (SL_3_1 "%%c" Fi_3_1) with number 3. The
        ' leader runs from the first circle up and to the left of the stem.
        Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD + 115 + 15, 70, SL_3_1 & "%%c" & Fi_3_1, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD + 115 + 15 - 50, 70, "3", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + HD + 115, 70, "LA.KHAC")
        '---------------------------------------------------------------------------------------
        If (SL_3_1 = 4 Or SL_3_1 = 5) And (SL_4_1 = 4 Or SL_4_1 = 5) Then
            ' TGD3 only feeds the last argument, which works out to the same -0.4142 as for the
            ' full loop.
            Dim TGD3 As Double = 30
            Dim P1_1 As Double = Bm - B1 - BD / 2 + TGD2
            Dim P1_2 As Double = 2 * TGD2
            Dim P1_3 As Double = Bm - B1 - BD / 2 + TGD2
            Dim P1_4 As Double = HD - 2 * TGD2
            Dim P1_5 As Double = Bm - B1 - BD / 2 + 2 * TGD2
            Dim P1_6 As Double = HD - TGD2
            Dim P1_7 As Double = Bm - B1 + BD / 2 - 2 * TGD2 - Ltang
            Dim P1_8 As Double = HD - TGD2
            Dim P1_9 As Double = Bm - B1 + BD / 2 - TGD2 - Ltang
            Dim P1_10 As Double = HD - 2 * TGD2
            Dim P1_11 As Double = Bm - B1 + BD / 2 - TGD2 - Ltang
            Dim P1_12 As Double = 2 * TGD2
            Dim P1_13 As Double = Bm - B1 + BD / 2 - 2 * TGD2 - Ltang
            Dim P1_14 As Double = TGD2
            Dim P1_15 As Double = Bm - B1 - BD / 2 + 2 * TGD2
            Dim P1_16 As Double = TGD2
            AddPolylinedai(pt.X + P1_1, pt.Y + P1_2, pt.X + P1_3, pt.Y + P1_4, pt.X + P1_5, pt.Y + P1_6, pt.X + P1_7, pt.Y + P1_8, pt.X + P1_9, pt.Y + P1_10, pt.X + P1_11, pt.Y + P1_12, pt.X + P1_13, pt.Y + P1_14, pt.X + P1_15, pt.Y + P1_16, "LA.TD", 2, -(TGD3 / 3.4142) / (TGD3 / 1.4142))
            Dim TGD4 As Double = 30
            Dim P2_1 As Double = Bm - B1 - BD / 2 + TGD2 + Ltang
            Dim P2_2 As Double = 2 * TGD2
            Dim P2_3 As Double = Bm - B1 - BD / 2 + TGD2 + Ltang
            Dim P2_4 As Double = HD - 2 * TGD2
            Dim P2_5 As Double = Bm - B1 - BD / 2 + 2 * TGD2 + Ltang
            Dim P2_6 As Double = HD - TGD2
            Dim P2_7 As Double = Bm - B1 + BD / 2 - 2 * TGD2
            Dim P2_8 As Double = HD - TGD2
            Dim P2_9 As Double = Bm - B1 + BD / 2 - TGD2
            Dim P2_10 As Double = HD - 2 * TGD2
            Dim P2_11 As Double = Bm - B1 + BD / 2 - TGD2
            Dim P2_12 As Double = 2 * TGD2
            Dim P2_13 As Double = Bm - B1 + BD / 2 - 2 * TGD2
            Dim P2_14 As Double = TGD2
            Dim P2_15 As Double = Bm - B1 - BD / 2 + 2 * TGD2 + Ltang
            Dim P2_16 As Double = TGD2
            AddPolylinedai(pt.X + P2_1, pt.Y + P2_2, pt.X + P2_3, pt.Y + P2_4, pt.X + P2_5, pt.Y + P2_6, pt.X + P2_7, pt.Y + P2_8, pt.X + P2_9, pt.Y + P2_10, pt.X + P2_11, pt.Y + P2_12, pt.X + P2_13, pt.Y + P2_14, pt.X + P2_15, pt.Y + P2_16, "LA.TD", 2, -(TGD4 / 3.4142) / (TGD4 / 1.4142))
            ' This leader runs from the inner side of the narrowed loop across to the "d" label
            ' row at HD - 200, which is drawn for every case a few steps below.
            AddLeader3(pt.X + Bm - B1 + BD / 2 - TGD2 - Ltang, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - TGD2, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        End If
        ' For counts of 6 or 7 the two loops are narrowed by 2 * Ltang instead of Ltang. The
        ' schedule narrows its "D" row width by the same amount.
        If (SL_3_1 = 6 Or SL_3_1 = 7) And (SL_4_1 = 6 Or SL_4_1 = 7) Then
            Dim TGD5 As Double = 30
            Dim P3_1 As Double = Bm - B1 - BD / 2 + TGD2
            Dim P3_2 As Double = 2 * TGD2
            Dim P3_3 As Double = Bm - B1 - BD / 2 + TGD2
            Dim P3_4 As Double = HD - 2 * TGD2
            Dim P3_5 As Double = Bm - B1 - BD / 2 + 2 * TGD2
            Dim P3_6 As Double = HD - TGD2
            Dim P3_7 As Double = Bm - B1 + BD / 2 - 2 * TGD2 - 2 * Ltang
            Dim P3_8 As Double = HD - TGD2
            Dim P3_9 As Double = Bm - B1 + BD / 2 - TGD2 - 2 * Ltang
            Dim P3_10 As Double = HD - 2 * TGD2
            Dim P3_11 As Double = Bm - B1 + BD / 2 - TGD2 - 2 * Ltang
            Dim P3_12 As Double = 2 * TGD2
            Dim P3_13 As Double = Bm - B1 + BD / 2 - 2 * TGD2 - 2 * Ltang
            Dim P3_14 As Double = TGD2
            Dim P3_15 As Double = Bm - B1 - BD / 2 + 2 * TGD2
            Dim P3_16 As Double = TGD2
            AddPolylinedai(pt.X + P3_1, pt.Y + P3_2, pt.X + P3_3, pt.Y + P3_4, pt.X + P3_5, pt.Y + P3_6, pt.X + P3_7, pt.Y + P3_8, pt.X + P3_9, pt.Y + P3_10, pt.X + P3_11, pt.Y + P3_12, pt.X + P3_13, pt.Y + P3_14, pt.X + P3_15, pt.Y + P3_16, "LA.TD", 2, -(TGD5 / 3.4142) / (TGD5 / 1.4142))
            Dim TGD6 As Double = 30
            Dim P4_1 As Double = Bm - B1 - BD / 2 + TGD2 + 2 * Ltang
            Dim P4_2 As Double = 2 * TGD2
            Dim P4_3 As Double = Bm - B1 - BD / 2 + TGD2 + 2 * Ltang
            Dim P4_4 As Double = HD - 2 * TGD2
            Dim P4_5 As Double = Bm - B1 - BD / 2 + 2 * TGD2 + 2 * Ltang
            Dim P4_6 As Double = HD - TGD2
            Dim P4_7 As Double = Bm - B1 + BD / 2 - 2 * TGD2
            Dim P4_8 As Double = HD - TGD2
            Dim P4_9 As Double = Bm - B1 + BD / 2 - TGD2
            Dim P4_10 As Double = HD - 2 * TGD2
            Dim P4_11 As Double = Bm - B1 + BD / 2 - TGD2
            Dim P4_12 As Double = 2 * TGD2
            Dim P4_13 As Double = Bm - B1 + BD / 2 - 2 * TGD2
            Dim P4_14 As Double = TGD2
            Dim P4_15 As Double = Bm - B1 - BD / 2 + 2 * TGD2 + 2 * Ltang
            Dim P4_16 As Double = TGD2
            AddPolylinedai(pt.X + P4_1, pt.Y + P4_2, pt.X + P4_3, pt.Y + P4_4, pt.X + P4_5, pt.Y + P4_6, pt.X + P4_7, pt.Y + P4_8, pt.X + P4_9, pt.Y + P4_10, pt.X + P4_11, pt.Y + P4_12, pt.X + P4_13, pt.Y + P4_14, pt.X + P4_15, pt.Y + P4_16, "LA.TD", 2, -(TGD6 / 3.4142) / (TGD6 / 1.4142))
            AddLeader3(pt.X + Bm - B1 + BD / 2 - TGD2 - 2 * Ltang, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - TGD2, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        End If
        '_____________________________________________________________
        'thep phần tán 4__________________________________________________
        Dim Lq As Integer
        ' The bottom row mirrors the top one at y = 55 with SL_4_1 circles. For example, BD = 300
        ' and SL_4_1 = 5 give 190 / 4 = 47.5, which rounds to 48 under banker's rounding.
        Lq = ((BD - (2 * TGD2 + 50)) / (SL_4_1 - 1))
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + TGD2 + 25, 20, "LA.TC", 0, 0, CInt(SL_4_1), Lq)
        VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + TGD2 + 25, 20, "LA.TC", 0, 0, CInt(SL_4_1), Lq)
        '---------------------------------------------------------------------------------------
        AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + 55, pt.X + Bm - B1 - BD / 2 - 32, pt.Y + 225, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + 225, "LA.DIM")
        Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + 225 + 15, 70, SL_4_1 & "%%c" & Fi_4_1, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + 225 + 15 - 50, 70, "4", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + 225, 70, "LA.KHAC")
        '---------------------------------------------------------------------------------------
        'leader
        AddLeader3(pt.X + Bm - B1 + BD / 2 - TGD2, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - TGD2, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        Addtext(pt.X + Bm - B1 + BD / 2, pt.Y + HD - 200 + 15, 70, "%%c" & Fi_5 & "a" & A_5, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD - 200 - 35, 70, "d", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 + BD / 2 + 270 + 70, pt.Y + HD - 200, 70, "LA.KHAC")
        '---------------------------------------------------------------------------------------
        'thep bo sung 1 one
        If cb_3_Lop2.Checked Then
            ' The optional second top row sits 60 below the first (at HD - 115) and uses its own
            ' count SL_3_2 with the same spacing rule. Its circled number is written later by the
            ' shared If chain.
            Dim L3Lop2 As Integer
            L3Lop2 = ((BD - (2 * TGD2 + 50)) / (SL_3_2 - 1))
            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD - TGD2 - 25 - 60, 20, "LA.TC", 0, 0, CInt(SL_3_2), L3Lop2)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD - TGD2 - 25 - 60, 20, "LA.TC", 0, 0, CInt(SL_3_2), L3Lop2)
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + HD - 115, pt.X + Bm - B1 + BD / 2 + 32, pt.Y + HD + 115, pt.X + Bm - B1 + BD / 2 + 230, pt.Y + HD + 115, "LA.DIM")
            Addtext(pt.X + Bm - B1 + BD / 2 + 32, pt.Y + HD + 115 + 15, 70, SL_3_2 & "%%c" & Fi_3_2, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + BD / 2 + 230 + 70, pt.Y + HD + 115, 70, "LA.KHAC")

        End If


        ' The optional second bottom row sits 60 above the first (at y = 115) with SL_4_2 circles.
        ' Its number is also assigned later.
        If cb_4_Lop2.Checked Then


            Dim L4Lop2 As Integer
            L4Lop2 = ((BD - (2 * TGD2 + 50)) / (SL_4_2 - 1))
            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + TGD2 + 25 + 60, 20, "LA.TC", 0, 0, CInt(SL_4_2), L4Lop2)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + TGD2 + 25 + 60, 20, "LA.TC", 0, 0, CInt(SL_4_2), L4Lop2)
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + 115, pt.X + Bm - B1 + BD / 2 + 32, pt.Y + 225, pt.X + Bm - B1 + BD / 2 + 230, pt.Y + 225, "LA.DIM")
            Addtext(pt.X + Bm - B1 + BD / 2 + 32, pt.Y + 225 + 15, 70, SL_4_2 & "%%c" & Fi_4_2, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + BD / 2 + 230 + 70, pt.Y + 225, 70, "LA.KHAC")

        End If

        'thep 
        If cbThepBoSung.Checked Then
            ' The optional middle set draws SL_6 circles at HD / 2, a horizontal bar 20 above
            ' that, and two short slanted ends. Two leaders meet at one label for the count and
            ' Fi_6, and a third leader goes to the Fi_7 at A_7 label.
            Dim L6Lop2 As Integer
            L6Lop2 = ((BD - (2 * TGD2 + 50)) / (SL_6 - 1))
            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD / 2, 20, "LA.TC", 0, 0, CInt(SL_6), L6Lop2)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + TGD2 + 25, pt.Y + HD / 2, 20, "LA.TC", 0, 0, CInt(SL_6), L6Lop2)
            VeDoanThang(Bm - B1 - BD / 2 + 95, HD / 2 - 40, Bm - B1 - BD / 2 + 55, HD / 2 - 20, "LA.TD", pt.X, pt.Y)
            VeDoanThang(Bm - B1 - BD / 2 + 55, HD / 2 + 20, Bm - B1 + BD / 2 - 55, HD / 2 + 20, "LA.TD", pt.X, pt.Y) ' ve thep xien
            VeDoanThang(Bm - B1 + BD / 2 - 95, HD / 2 - 40, Bm - B1 + BD / 2 - 55, HD / 2 - 20, "LA.TD", pt.X, pt.Y) ' ve thep xien
            AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + HD / 2, pt.X + Bm - B1, pt.Y + HD / 2 + 150, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150, "LA.DIM")
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + HD / 2, pt.X + Bm - B1, pt.Y + HD / 2 + 150, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150, "LA.DIM")
            Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150 + 15, 70, SL_6 & "%%c" & Fi_6, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + HD / 2 + 150, 70, "LA.KHAC")
            AddLeader3(pt.X + Bm - B1 + BD / 4, pt.Y + HD / 2 + 20, pt.X + Bm - B1 + BD / 4, pt.Y + HD / 2 - 50, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD / 2 - 50, "LA.DIM")
            Addtext(pt.X + Bm - B1 + BD / 2, pt.Y + HD / 2 - 50 + 15, 70, "%%c" & Fi_7 & "a" & A_7, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + BD / 2 + 270 + 70, pt.Y + HD / 2 - 50, 70, "LA.KHAC")

        End If

        'thep bo sung 2 hai
        '----------------------------------------
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then

            ' Numbers go on after 4 in a fixed order: second top row, second bottom row, then the
            ' two labels of the middle set. With only cb_3_Lop2 and cbThepBoSung checked, the
            ' labels are 5, 6 and 7. The all-unchecked branch writes nothing.
            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then

            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "5", "LA.TEXT", 0.7)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)

            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "6", "LA.TEXT", 0.7)




        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            ' With only the middle set checked, its count label takes 5 and its Fi_7 label takes
            ' 6. These are the same numbers used by schedule rows 5 and 6 in this case.
            Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD / 2 + 150 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD / 2 - 50 - 35, 70, "6", "LA.TEXT", 0.7)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then

            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD / 2 + 150 + 15 - 50, 70, "6", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD / 2 - 50 - 35, 70, "7", "LA.TEXT", 0.7)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD / 2 + 150 + 15 - 50, 70, "6", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD / 2 - 50 - 35, 70, "7", "LA.TEXT", 0.7)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "6", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD / 2 + 150 + 15 - 50, 70, "7", "LA.TEXT", 0.7)
            Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD / 2 - 50 - 35, 70, "8", "LA.TEXT", 0.7)

        End If

        'ten vi tri
        Addtext(pt.X, pt.Y - 850, 100, "%%u" & "MÓNG " & ToUnicode(TenCauKien, True, False) & " (SL: " & SoLuong & ")" & "L= " & Math.Round(Lm / 1000, 3) & " m", "LA.TEXT", 0.7)

        '_____________________________________________________________
        'Ve mat cat tai vi tri day cot
        NewProject("TY", "Data\Template.dwg")
        ' The TY block goes under the dashed centre line at Bm - B1, 470 below the base. Above it,
        ' the section title prints Lm / 1000 rounded to three places, so 6250 is shown as "L= 6.25
        ' m".
        Insert_Block1((Bm - B1), -C_Lot - 370, "TY", pt.X, pt.Y)
        '-----------------------------------------------------------
        Dim TITLEx As Decimal = pt.X + Bm + 1000
        Dim TITLEy As Decimal = pt.Y + HD - 220

        '________________________________________________chu nhat__________________________________________
        '_________Khoi bang tinh____________________________________________________
        Dim MK As Decimal = 0.00000616537558266997D
        NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        ' The header block sits at (-150, 440) from the table origin. Rows are then placed
        ' downward from the origin, 90 apart.
        Insert_Block1(-150, 440, "TIEUDE.BTKD", TITLEx, TITLEy)

        ' The DAY_ values come from the text boxes, the BT_ values from the list. BT_PHAI and
        ' BT_TRAI are columns 3 and 4 of the last row, BT_TRAI1 is column 4 of the first row, and
        ' BT_GIUA is their difference: 400 - 150 gives 250.
        Dim DAY_PHAI As Integer = txt_Phai.Text
        Dim DAY_TRAI As Integer = txt_Trai.Text
        Dim BT_PHAI As Integer = Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(3).Text
        Dim BT_TRAI As Integer = Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(4).Text
        Dim BT_TRAI1 As Integer = Liv_MB.Items(0).SubItems(4).Text
        Dim BT_GIUA As Integer = BT_PHAI - BT_TRAI


        Dim LTHEP As Decimal
        Dim Hct As Decimal
        Dim Lct1 As Decimal
        Dim SLct1 As Decimal
        Dim SLTong1 As Decimal
        Dim LTCT1 As Decimal
        '----
        LTHEP = (Bm - 50)
        Hct = Fi_1
        Lct1 = LTHEP

        SLct1 = Math.Round(((Lm + (DAY_PHAI) + (DAY_TRAI)) / (A_1)), 0)
        SLTong1 = SLct1 * SoLuong
        LTCT1 = Lct1 * SLTong1
        Add_TK_Type1_Ex_MD(TITLEx, TITLEy, 1, Lct1, Hct, SLct1, SoLuong)


        'ct 9 bang 3 thanh
        Dim Lct4 As Decimal
        Dim SLct4 As Decimal
        Dim SLTong4 As Decimal
        Dim LTct4 As Decimal
        Dim Hct4 As Decimal
        Hct4 = Fi_2
        Dim Ltb3 As Integer

        ' A length over 11700 gets k3 * 30 * Fi added, where k3 = Lm / 11700 is rounded to the
        ' nearest integer on assignment, not truncated. For example, 25000 gives 2.14, so 2, and
        ' with Fi_2 = 12 that adds 720; 17550 gives 1.5, which rounds to 2. The same rule is
        ' repeated for rows 3, 4 and 5 to 7.
        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            Ltb3 = (Lm - 50) + (k3 * 30 * Fi_2) + DAY_PHAI + DAY_TRAI
        Else

            Ltb3 = ((Lm) - 50) + (DAY_PHAI) + (DAY_TRAI)
        End If
        Lct4 = Ltb3

        ' Row 2's count comes from the width, not the length: Bm = 1200 and A_2 = 200 give 6 per
        ' copy. Its length uses the DAY_ extensions from the text boxes.
        SLct4 = Math.Round(((Bm) / (A_2)), 0)
        SLTong4 = SLct4 * SoLuong
        LTct4 = Lct4 * SLTong4

        ' Schedule rows are 90 apart: rows 1 to 4 at 0, -90, -180 and -270, optional rows from
        ' -360, and the "D" row last at -TTDY.
        Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 90, 2, Lct4, Hct4, SLct4, SoLuong)


        'phuong2 bang 4_____________________________________________________________
        '---------------------------------------------------------------------

        '-------------
        Dim MOP1 As Decimal
        Dim Lct31 As Integer
        Dim LTct31 As Decimal
        Dim Hct31 As Decimal
        Hct31 = Fi_3_1

        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            ' From row 3 on, the length extensions come from the list (BT_TRAI1 + BT_GIUA), not
            ' the text boxes. Lct31 is an Integer, so the sum is rounded.
            Lct31 = (Lm - 50) + (k3 * 30 * Fi_3_1) + BT_TRAI1 + BT_GIUA
        Else

            Lct31 = ((Lm) - 50) + BT_TRAI1 + BT_GIUA
        End If
        MOP1 = (HD - 50)
        ' Row 3 has a leg of HD - 50 at each end of the straight part. HD = 500, Lm = 6000,
        ' BT_TRAI1 = 150 and BT_GIUA = 250 give 450 + 6350 + 450 = 7250 per bar, and the three
        ' parts are passed separately to the Type8 row.
        LTct31 = (MOP1 + Lct31) + MOP1

        Dim SLP311 As Decimal

        SLP311 = (SL_3_1) * (SoLuong)
        ' The total length scales by SL_3_1 times SoLuong, the same count of bars drawn in the
        ' section's top row.
        LTct31 = LTct31 * SLP311
        '---
        Add_TK_Type8_Ex_MD(TITLEx, TITLEy - 180, 3, MOP1, Lct31, MOP1, Hct31, SL_3_1, SoLuong)


        'phuong3 bang 5______________________________________________________________________________
        '--------------------------------
        Dim Ltb32 As Integer
        Dim Lct32 As Decimal
        Dim LTct32 As Decimal
        Dim Hct32 As Decimal
        Hct32 = Fi_4_1

        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            Ltb32 = (Lm - 50) + (k3 * 30 * Fi_4_1) + BT_TRAI1 + BT_GIUA
        Else

            ' Row 4 is straight only, using the bottom-row diameter Fi_4_1 and the bottom-row
            ' count SL_4_1.
            Ltb32 = ((Lm) - 50) + BT_TRAI1 + BT_GIUA
        End If
        Lct32 = Ltb32

        LTct32 = (Lct32)
        Dim SLP321 As Decimal
        SLP321 = (SL_4_1) * (SoLuong)
        LTct32 = LTct32 * SLP321
        '-----
        Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 270, 4, Lct32, Hct32, SL_4_1, SoLuong)


        'phuong4 khung thep bang 8________________________________________________________________
        Dim RR As Decimal
        Dim SS As Decimal
        Dim UU As Decimal
        ' The "D" row describes the closed loop. MOP3 is its width, MOD4 = HD - 50 its height and
        ' X4 = 60 its end length, with SS = 2 * (MOP3 + MOD4 + X4). BD = 300 and HD = 500 give 2 *
        ' (250 + 450 + 60) = 1520. The count per copy is round(Lm / A_5): 6000 / 150 gives 40.
        Dim MOP3 As Decimal = BD - 50
        RR = Math.Round(Lm / (A_5), 0)

        ' These cases match the narrowed double loops drawn in the section. The width drops by
        ' Ltang (or 2 * Ltang) and the count doubles: BD = 300 and Ltang = 63 give a width of 187
        ' and a count of 80.
        If (SL_3_1 = 4 Or SL_3_1 = 5) And (SL_4_1 = 4 Or SL_4_1 = 5) Then
            MOP3 = BD - 50 - Ltang
            RR = Math.Round(Lm / (A_5), 0) * 2
        End If

        If (SL_3_1 = 6 Or SL_3_1 = 7) And (SL_4_1 = 6 Or SL_4_1 = 7) Then
            MOP3 = BD - 50 - (2 * Ltang)
            RR = Math.Round(Lm / (A_5), 0) * 2
        End If

        Dim MOD4 As Decimal = HD - 50
        Dim X4 As Decimal = 60
        Dim Fi3 As Decimal
        Fi3 = Fi_5
        SS = (MOP3 * 2) + (MOD4 * 2) + (X4 * 2)
        UU = RR * SoLuong
        Dim LL As Decimal
        LL = SS * UU

        ' SLLL is the number of separators between rows, four plus one per checked box, and TTDY =
        ' 90 * SLLL places the "D" row last. With two boxes checked, SLLL = 6 and "D" sits at -540
        ' below rows 1 to 6.
        Dim TTDY As Integer
        Dim SLLL As Integer
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            TTDY = 360
            SLLL = 4

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            TTDY = 450
            SLLL = 5
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            TTDY = 450
            SLLL = 5
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            TTDY = 540
            SLLL = 6
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            TTDY = 540
            SLLL = 6
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            TTDY = 630
            SLLL = 7
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            TTDY = 630
            SLLL = 7
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            TTDY = 720
            SLLL = 8
        End If

        '---------------------------------------------------------------------------------------
        Add_TK_Type13_Ex_MD(TITLEx, TITLEy - TTDY, "D", MOP3, MOD4, X4, Fi3, RR, SoLuong)

        've khung dau cot
        Addline1(-150, 90, -150, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(0, 90, 0, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(100, 90, 100, -TTDY, "LA.BT", TITLEx, TITLEy)

        Addline1(705, 90, 705, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(830, 90, 830, -TTDY, "LA.BT", TITLEx, TITLEy)

        Addline1(1050, 90, 1050, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(1175, 90, 1175, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(1300, 90, 1300, -TTDY, "LA.BT", TITLEx, TITLEy)

        Addline1(1520, 90, 1520, -TTDY, "LA.BT", TITLEx, TITLEy)
        Addline1(1740, 90, 1740, -TTDY, "LA.BT", TITLEx, TITLEy)

        Addline1(-150, -TTDY, 1740, -TTDY, "LA.BT", TITLEx, TITLEy)

        ' Separators are drawn only across the 0–100 and 705–1740 spans. The -150 to 0 column
        ' holds the rotated side label.
        For i As Integer = 0 To SLLL - 1
            Addline1(0, -i * 90, 100, -i * 90, "LA.BT", TITLEx, TITLEy)
            Addline1(705, -i * 90, 1740, -i * 90, "LA.BT", TITLEx, TITLEy)
        Next i

        ' The side label is rotated 90 and uses the raw txtTenCauKien text. The drawing titles
        ' pass the same name through ToUnicode.
        AddTextok(-60, -210, "MÓNG " & txtTenCauKien.Text & " (SL: " & SoLuong & ")", 25, "LA.TEXT", 0.7, 90, TITLEx, TITLEy)

        'phuong5 khung thep bang 9________________________________________________________________
        'Ct9


        Dim Hct13 As Decimal

        ' The values for rows 5 to 7 are computed whether or not their boxes are checked. Only the
        ' branches further down decide which of them reach the table.
        Hct13 = Fi_3_2
        Dim Ltb13 As Integer

        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            Ltb13 = (Lm - 50) + (k3 * 30 * Fi_3_2) + BT_TRAI1 + BT_GIUA
        Else

            Ltb13 = (Lm - 50) + BT_TRAI1 + BT_GIUA
        End If
        Dim MOP13 As Decimal
        MOP13 = (HD - 50)
        Dim Lct13 As Decimal
        Dim SLCt13 As Decimal
        Dim LTct13 As Decimal

        ' Lct13 adds two legs of HD - 50 to the straight part, like row 3. The Type8 calls below
        ' are given MOP13, Ltb13 and MOP13 separately rather than this sum.
        Lct13 = (MOP13 + Ltb13) + MOP13

        SLCt13 = (SL_3_2) * (SoLuong)

        LTct13 = Lct13 * SLCt13
        ' mk

        Dim MKCT13 As Decimal
        ' The rounded product of total length, MK and Fi_3_2 squared is kept in MKCT13. The same
        ' product for Fi_4_2 goes into MKCT14.
        MKCT13 = Math.Round(LTct13 * MK * (Fi_3_2 ^ 2), 2)

        'phuong5 khung thep bang 10❺❺❺❺___________________________________________________________
        'CT10❺❺❺❺


        Dim Hct14 As Decimal
        Dim Ltb14 As Integer

        Hct14 = Fi_4_2

        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            Ltb14 = (Lm - 50) + (k3 * 30 * Fi_4_2) + BT_TRAI1 + BT_GIUA
        Else

            Ltb14 = (Lm - 50) + BT_TRAI1 + BT_GIUA

        End If

        Dim Lct14 As Decimal
        Dim SLct14 As Decimal
        Dim LTct14 As Decimal

        Lct14 = Ltb14
        SLct14 = (SL_4_2) * (SoLuong)

        LTct14 = Lct14 * SLct14
        ' mk

        Dim MKCT14 As Decimal
        MKCT14 = Math.Round(LTct14 * MK * (Fi_4_2 ^ 2), 2)

        'phuong5 khung thep bang 11❻❻❻❻ doc _______________________________________________________________
        Dim Hct15 As Decimal
        Dim Ltb15 As Integer

        Hct15 = Fi_6
        If Lm > 11700 Then
            Dim k3 As Integer
            k3 = Lm / 11700
            Ltb15 = (Lm - 50) + (k3 * 30 * Fi_6) + BT_TRAI1 + BT_GIUA
        Else

            Ltb15 = (Lm - 50) + BT_TRAI1 + BT_GIUA

        End If


        Dim Lct15 As Decimal
        Dim SLct15 As Decimal
        Dim LTct15 As Decimal

        Lct15 = Ltb15
        SLct15 = (SL_6) * (SoLuong)

        LTct15 = Lct15 * SLct15

        '----------
        Dim MOPXIEN As Decimal = BD - 50
        Dim C60 As Decimal = 60
        Dim Fi7 As Decimal = Fi_7
        Dim LXien1 As Decimal = (MOPXIEN) + (2 * C60)
        Dim SLXien1 As Decimal = Math.Round(Lm / (A_7), 0)
        '---
        Dim SLL6 As Decimal = SLXien1 * SoLuong


        Dim LTXien As Decimal = LXien1 * SLL6
        '----

        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then


            'phuong5 khung thep bang 11❻❻❻❻nam ngang


        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            ' Optional rows are filled from -360 in the fixed order second top row (Type8), second
            ' bottom row, middle row, then Fi_7 row (Type3). A row's number is its place in that
            ' order, which matches the circled numbers drawn in the section.
            Add_TK_Type8_Ex_MD(TITLEx, TITLEy - 360, 5, MOP13, Ltb13, MOP13, Hct13, SL_3_2, SoLuong)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then

            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 360, 5, Ltb14, Hct14, SL_4_2, SoLuong)


        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            Add_TK_Type8_Ex_MD(TITLEx, TITLEy - 360, 5, MOP13, Ltb13, MOP13, Hct13, SL_3_2, SoLuong)
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 450, 6, Ltb14, Hct14, SL_4_2, SoLuong)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 360, 5, Ltb15, Hct15, SL_6, SoLuong)
            Add_TK_Type3_Ex_md(TITLEx, TITLEy - 450, 6, MOPXIEN, C60, Fi7, SLXien1, SoLuong)


        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            Add_TK_Type8_Ex_MD(TITLEx, TITLEy - 360, 5, MOP13, Ltb13, MOP13, Hct13, SL_3_2, SoLuong)
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 450, 6, Ltb15, Hct15, SL_6, SoLuong)
            Add_TK_Type3_Ex_md(TITLEx, TITLEy - 540, 7, MOPXIEN, C60, Fi7, SLXien1, SoLuong)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 360, 5, Ltb14, Hct14, SL_4_2, SoLuong)
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 450, 6, Ltb15, Hct15, SL_6, SoLuong)
            Add_TK_Type3_Ex_md(TITLEx, TITLEy - 540, 7, MOPXIEN, C60, Fi7, SLXien1, SoLuong)


        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            Add_TK_Type8_Ex_MD(TITLEx, TITLEy - 360, 5, MOP13, Ltb13, MOP13, Hct13, SL_3_2, SoLuong)
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 450, 6, Ltb14, Hct14, SL_4_2, SoLuong)
            Add_TK_Type1_Ex_MD(TITLEx, TITLEy - 540, 7, Ltb15, Hct15, SL_6, SoLuong)
            Add_TK_Type3_Ex_md(TITLEx, TITLEy - 630, 8, MOPXIEN, C60, Fi7, SLXien1, SoLuong)


        End If
        've mat cat tai vi tri day cot
        For k As Integer = 0 To Liv_MB.Items.Count - 1
            ' The elevation loop handles one list row per pass. Column 0 is the label, column 1 is
            ' x (the span ending at this row), column 2 is y (its position along the length), and
            ' columns 3 and 4 are z and w. The row with y = 0 is the left end, and the row whose y
            ' equals the last row's y is the right end.
            Dim chieudai_MB As Integer
            ' This is re-read on every pass and is always the last row's column 2, the same source
            ' as Lm. The elevation's origin is placed that length plus DAY_PHAI1 plus 2000 to the
            ' left of pt.
            chieudai_MB = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString())
            Dim DAY_PHAI1 As Integer = txt_Phai.Text
            Dim DAY_TRAI1 As Integer = txt_Trai.Text


            Dim KyHieu As String
            KyHieu = Liv_MB.Items(k).SubItems(0).Text

            Dim x As Integer = Liv_MB.Items(k).SubItems(1).Text
            Dim y As Integer = Liv_MB.Items(k).SubItems(2).Text
            Dim z As Integer = Liv_MB.Items(k).SubItems(3).Text
            Dim w As Integer = Liv_MB.Items(k).SubItems(4).Text
            Dim iX As Integer = y
            ' iX is the column position and W1 = y - x is where the preceding span starts. A row
            ' at y = 5000 with x = 3000 gives a span from 2000 to 5000.
            Dim W1 As Integer = y - x

            Dim TTCOLD_X As Decimal = pt.X - chieudai_MB - DAY_PHAI1 - 2000
            Dim TTCOLD_Y As Decimal = 0 + pt.Y
            Dim TTCOLDLP2 As Integer = 500
            ' Each row gets a dashed centre line at its own iX, from 250 below the base to 500
            ' above the top, matching the section's centre line.
            VeDoanThang(0, -C_Lot - 150, 0, HD + 150 + 500, "LA.DUT", TTCOLD_X + iX, TTCOLD_Y)
            '---------------------------
            'day can ben trai
            If x > 0 Then
                ' This reads the previous row, so x > 0 should occur only on rows after the first.
                ' It draws the top edge at HD between the previous row's z - w and this row's x -
                ' w, both measured from W1.
                VeDoanThang(Liv_MB.Items(k - 1).SubItems(3).Text - Liv_MB.Items(k - 1).SubItems(4).Text, HD, x - w, HD, "LA.BT", TTCOLD_X + W1, TTCOLD_Y)
            End If
            '---------------------------
            If x > 0 Then
                ' The span dimension runs from W1 to W1 + x, which is this row's y.
                AddDim(TTCOLD_X + W1, TTCOLD_Y - 250, TTCOLD_X + W1 + x, TTCOLD_Y - 250, TTCOLD_X, TTCOLD_Y - 250 - 150, 0)
            End If

            ' The overall length dimension is pushed C lower than the span chain. Its coordinates
            ' do not depend on k, so every pass draws it in the same place.
            AddDim(TTCOLD_X, TTCOLD_Y - 250, TTCOLD_X + chieudai_MB, TTCOLD_Y - 250, TTCOLD_X, TTCOLD_Y - 250 - 150 - C, 0)
            '---------------------------
            VeDoanThang(-DAY_TRAI1, 0, chieudai_MB + DAY_PHAI1, 0, "LA.BT", TTCOLD_X, TTCOLD_Y)

            '----
            If y = 0 Then
                ' At the left end, the outline goes up h1 at -DAY_TRAI1, slopes to -w at h1 + h2,
                ' and rises 500 above HD. Other rows only draw the line from HD to HD + 500 at
                ' their own iX - w.
                VeDoanThang(-DAY_TRAI1, 0, -DAY_TRAI1, h1, "LA.BT", TTCOLD_X, TTCOLD_Y)
                VeDoanThang(-DAY_TRAI1, h1, -w, h2 + h1, "LA.BT", TTCOLD_X, TTCOLD_Y)
                VeDoanThang(-w, (h2 + h1), -w, HD + TTCOLDLP2, "LA.BT", TTCOLD_X, TTCOLD_Y)        ''Ve dan duong xen
            Else
                VeDoanThang(-w, HD, -w, HD + TTCOLDLP2, "LA.BT", TTCOLD_X + iX, TTCOLD_Y)
            End If
            '_______________________________________________________________-
            If y = chieudai_MB Then
                ' The right end mirrors the left one, with its sloped face ending at chieudai_MB +
                ' z - w. Other rows draw a single line at iX + z - w from HD upward.
                VeDoanThang(chieudai_MB + DAY_PHAI1, 0, chieudai_MB + DAY_PHAI1, h1, "LA.BT", TTCOLD_X, TTCOLD_Y)
                VeDoanThang(chieudai_MB + DAY_PHAI1, h1, chieudai_MB + (z - w), h2 + h1, "LA.BT", TTCOLD_X, TTCOLD_Y)
                VeDoanThang(chieudai_MB + (z - w), (h2 + h1), chieudai_MB + (z - w), HD + TTCOLDLP2, "LA.BT", TTCOLD_X, TTCOLD_Y)       ''Ve dan duong xen
            Else
                VeDoanThang(z - w, HD, z - w, HD + TTCOLDLP2, "LA.BT", TTCOLD_X + iX, TTCOLD_Y)
            End If
            '---------------------------------------
            AddPolyline6(TTCOLD_X + iX - w - 50, TTCOLD_Y + HD + TTCOLDLP2, TTCOLD_X + iX - w + z / 2 - 50, TTCOLD_Y + HD + TTCOLDLP2, TTCOLD_X + iX - w + z / 2 - 50, TTCOLD_Y + HD + TTCOLDLP2 - 50, TTCOLD_X + iX - w + z / 2 + 50, TTCOLD_Y + HD + TTCOLDLP2 + 50, TTCOLD_X + iX - w + z / 2 + 50, TTCOLD_Y + HD + TTCOLDLP2, TTCOLD_X + iX - w + z + 50, TTCOLD_Y + HD + TTCOLDLP2, "LA.KHAC", 0)
            ' The band and hatch under the base span the whole length plus the DAY_ extensions and
            ' C_Lot. They do not depend on k, so each pass draws them at the same place.
            AddPolyline6(TTCOLD_X - DAY_TRAI1, TTCOLD_Y + 0, TTCOLD_X - DAY_TRAI1 - C_Lot, TTCOLD_Y + 0, TTCOLD_X - DAY_TRAI1 - C_Lot, TTCOLD_Y - C_Lot, TTCOLD_X + chieudai_MB + DAY_PHAI1 + C_Lot, TTCOLD_Y - C_Lot, TTCOLD_X + chieudai_MB + DAY_PHAI1 + C_Lot, TTCOLD_Y + 0, TTCOLD_X + chieudai_MB + DAY_PHAI1, TTCOLD_Y + 0, "LA.KHAC", 0)
            HacthPL4(TTCOLD_X - DAY_TRAI1 - C_Lot, TTCOLD_Y, TTCOLD_X + chieudai_MB + DAY_PHAI1 + C_Lot, TTCOLD_Y, TTCOLD_X + chieudai_MB + DAY_PHAI1 + C_Lot, TTCOLD_Y - C_Lot, TTCOLD_X - DAY_TRAI1 - C_Lot, TTCOLD_Y - C_Lot)

            '__________________________________________________________
            Dim Ltangcot As Integer
            ' The circles along the base are 200 apart from -DAY_TRAI1 + 80. For example, 6000 +
            ' 300 + 300 - 160 = 6440, divided by 200 gives 32.2, plus 1 gives 33.2, so 33 circles.
            Ltangcot = ((chieudai_MB + DAY_PHAI1 + DAY_TRAI1 - 160) / 200) + 1
            VeDuongTron_Hacth_Array(TTCOLD_X - DAY_TRAI1 + 80, TTCOLD_Y + 30, 15, "LA.TC", 0, 0, Ltangcot, 200)
            VeDuongTron_Array(TTCOLD_X - DAY_TRAI1 + 80, TTCOLD_Y + 30, 15, "LA.TC", 0, 0, Ltangcot, 200)
            '_______________________________________________________
            If y = 0 Then
            Else
                ' The left end row skips this pair of leaders and the Fi_1 label. Every other row
                ' draws them 80 and 280 past iX - DAY_TRAI1.
                AddLeader3(TTCOLD_X + iX - DAY_TRAI1 + 80, TTCOLD_Y + 30, TTCOLD_X + iX - DAY_TRAI1 + 80, TTCOLD_Y - 220, TTCOLD_X + iX - DAY_TRAI1 + 460, TTCOLD_Y - 220, "LA.DIM")
                AddLeader3(TTCOLD_X + iX - DAY_TRAI1 + 280, TTCOLD_Y + 30, TTCOLD_X + iX - DAY_TRAI1 + 80, TTCOLD_Y - 220, TTCOLD_X + iX - DAY_TRAI1 + 460, TTCOLD_Y - 220, "LA.DIM")
                '---
                Addtext(TTCOLD_X + iX - DAY_TRAI1 + 147, TTCOLD_Y - 207, 70, "%%c" & Fi_1 & "a" & A_1, "LA.TEXT", 0.7)
                Addtext(TTCOLD_X + iX - DAY_TRAI1 + 519, TTCOLD_Y - 258, 70, "1", "LA.TEXT", 0.7)
                AddCircle(TTCOLD_X + iX - DAY_TRAI1 + 530, TTCOLD_Y - 220, 70, "LA.KHAC")
                '_____________________________________________________
            End If
            '______________________________________________________________-
            If y = chieudai_MB Then
            Else
                ' The right end row skips the Fi_2 leader and label. Every other row places it 600
                ' right of its column.
                AddLeader3(TTCOLD_X + iX + 600, TTCOLD_Y + 45, TTCOLD_X + iX + 600, TTCOLD_Y - 220, TTCOLD_X + iX + 600 - 315, TTCOLD_Y - 220, "LA.DIM")
                Addtext(TTCOLD_X + iX + 600 - 295, TTCOLD_Y - 220 + 15, 70, "%%c" & Fi_2 & "a" & A_2, "LA.TEXT", 0.7)
                Addtext(TTCOLD_X + iX + 600 - 392, TTCOLD_Y - 220 - 43, 70, "2", "LA.TEXT", 0.7)
                AddCircle(TTCOLD_X + iX + 600 - 385, TTCOLD_Y - 220, 70, "LA.KHAC")
                '_______________________________________________________________
            End If
            '___________________________________________________
            'thep doc cot:
            If y = 0 Then

                ' At the left end, four vertical bars stand right of the column at -w + z + 50 +
                ' 150j, from 55 up to HD - 55. For example, w = 200 and z = 400 give 250, 400, 550
                ' and 700.
                For j As Integer = 0 To 3
                    VeDoanThang(-w + z + 50 + 150 * j, 55, -w + z + 50 + 150 * j, HD - 55, "LA.TD", TTCOLD_X, TTCOLD_Y)
                Next j
            ElseIf y = chieudai_MB Then
            Else

                For j As Integer = 0 To 3
                    VeDoanThang(-w + z + 50 + 150 * j, 55, -w + z + 50 + 150 * j, HD - 55, "LA.TD", TTCOLD_X + iX, TTCOLD_Y)
                Next j
            End If
            '___________________________________________________________-
            'thep doc dau cot
            If y = 0 Then
            Else
                ' Every row except the left end also gets four bars left of its column, at -w - 50
                ' - 150j from iX.
                For j As Integer = 0 To 3
                    VeDoanThang(-w - 50 - 150 * j, 55, -w - 50 - 150 * j, HD - 55, "LA.TD", TTCOLD_X + iX, TTCOLD_Y)
                Next j
            End If
            '__________________________________________________________________
            'thep doc giua
            If y <> chieudai_MB AndAlso CInt(Liv_MB.Items(k + 1).SubItems(1).Text) >= 1800 Then
                ' If the next row's span x is 1800 or more, three bars are placed 200 apart around
                ' half of that span, measured from this row. For example, x = 3000 gives 1300,
                ' 1500 and 1700.
                For j As Integer = -1 To 1
                    VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 * j, 55, Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 * j, HD - 55, "LA.TD", TTCOLD_X + iX, TTCOLD_Y)
                Next j
            Else
                ' A left-end row whose next span is under 1800 still gets the three middle bars.
                ' iX is 0 for that row, so TTCOLD_X alone places them.
                If y = 0 Then
                    For j As Integer = -1 To 1
                        VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 * j, 55, Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 * j, HD - 55, "LA.TD", TTCOLD_X, TTCOLD_Y)
                    Next j
                End If
            End If
            ''''''
            If y <> chieudai_MB Then
                ' Every row except the right end labels the top and bottom bar counts (3 and 4)
                ' 250 left of the middle of the next span, using the section's SL_3_1/Fi_3_1 and
                ' SL_4_1/Fi_4_1.
                AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200, TTCOLD_Y + HD - 55, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200, TTCOLD_Y + HD + 115 + 55, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200, TTCOLD_Y + HD + 115 + 55, "LA.DIM")
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200, TTCOLD_Y + HD + 115 + 55 + 15, 70, SL_3_1 & "%%c" & Fi_3_1, "LA.TEXT", 0.7)
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200 - 84, TTCOLD_Y + HD + 115 + 55 - 32, 70, "3", "LA.TEXT", 0.7)
                AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200 - 70, TTCOLD_Y + HD + 115 + 55, 70, "LA.KHAC")
                '_________________________________________________________________

                AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200, TTCOLD_Y + 55, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200, TTCOLD_Y + 250, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200, TTCOLD_Y + 250, "LA.DIM")
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200, TTCOLD_Y + 250 + 15, 70, SL_4_1 & "%%c" & Fi_4_1, "LA.TEXT", 0.7)
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200 - 84, TTCOLD_Y + 250 - 32, 70, "4", "LA.TEXT", 0.7)
                AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 50 - 200 - 200 - 70, TTCOLD_Y + 250, 70, "LA.KHAC")

                ' The optional second rows are labelled 250 right of the middle of the next span.
                ' Their circled numbers are written by the If chain further down.
                If cb_3_Lop2.Checked Then

                    AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + HD - 110, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + HD + 115 + 55, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20 + 200, TTCOLD_Y + HD + 115 + 55, "LA.DIM")

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + HD + 115 + 55 + 15, 70, SL_3_2 & "%%c" & Fi_3_2, "LA.TEXT", 0.7)
                    AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 70, TTCOLD_Y + HD + 115 + 55, 70, "LA.KHAC")

                End If


                If cb_4_Lop2.Checked Then

                    '_________________________________________________________________

                    AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + 110, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + 250, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20 + 200, TTCOLD_Y + 250, "LA.DIM")
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230 + 20, TTCOLD_Y + 250 + 15, 70, SL_4_2 & "%%c" & Fi_4_2, "LA.TEXT", 0.7)

                    AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 70, TTCOLD_Y + 250, 70, "LA.KHAC")
                End If

                'thep bo sung


                If cbThepBoSung.Checked Then

                    '_________________________________________________________________

                    AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990, TTCOLD_Y + HD / 2, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990, TTCOLD_Y + HD + 115 + 55, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200, TTCOLD_Y + HD + 115 + 55, "LA.DIM")
                    ' The middle set's count label sits 990 right of the next span's midpoint. The
                    ' two Fi_7 leaders start 1270 and 1670 past iX - w and join at one label.
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200, TTCOLD_Y + HD + 115 + 55 + 15, 70, SL_6 & "%%c" & Fi_6, "LA.TEXT", 0.7)
                    AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200 - 70, TTCOLD_Y + HD + 115 + 55, 70, "LA.KHAC")
                    '---
                    AddLeader3(TTCOLD_X + iX - w + 70 + 1200, TTCOLD_Y + HD / 2 + 15, TTCOLD_X + iX - w + 70 + 1200, TTCOLD_Y + HD + 115 + 55, TTCOLD_X + iX - w + 70 + 1200 - 200, TTCOLD_Y + HD + 115 + 55, "LA.DIM")

                    AddLeader3(TTCOLD_X + iX - w + 70 + 1600, TTCOLD_Y + HD / 2 + 15, TTCOLD_X + iX - w + 70 + 1200, TTCOLD_Y + HD + 115 + 55, TTCOLD_X + iX - w + 70 + 1200 - 200, TTCOLD_Y + HD + 115 + 55, "LA.DIM")

                    Addtext(TTCOLD_X + iX - w + 70 + 1200 - 200, TTCOLD_Y + HD + 115 + 55 + 15, 70, "%%c" & Fi_7 & "a" & A_7, "LA.TEXT", 0.7)
                    AddCircle(TTCOLD_X + iX - w + 70 + 1200 - 200 - 70, TTCOLD_Y + HD + 115 + 55, 70, "LA.KHAC")

                End If


                'ky thuoc mat cat
                VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 230, 250, Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 230, 250, "LA.DIM", TTCOLD_X + iX, TTCOLD_Y)
                ' A line at height 250 across the span midpoint gets three short slanted ticks at
                ' -200, 0 and +200 from that midpoint.
                VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 200 - 20, 270, Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 200 + 20, 230, "LA.DIM", TTCOLD_X + iX, TTCOLD_Y)
                VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 20, 270, Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 20, 230, "LA.DIM", TTCOLD_X + iX, TTCOLD_Y)
                VeDoanThang(Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 - 20, 270, Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 200 + 20, 230, "LA.DIM", TTCOLD_X + iX, TTCOLD_Y)

                ' The "d" label for Fi_5 at A_5 hangs 100 left of the next span's midpoint, below
                ' the base.
                AddLeader3(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100, TTCOLD_Y + 250, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100, TTCOLD_Y - 220, TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100 - 315, TTCOLD_Y - 220, "LA.DIM")
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100 - 295, TTCOLD_Y - 220 + 15, 70, "%%c" & Fi_5 & "a" & A_5, "LA.TEXT", 0.7)
                Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100 - 392, TTCOLD_Y - 220 - 43, 70, "d", "LA.TEXT", 0.7)
                AddCircle(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 - 100 - 385, TTCOLD_Y - 220, 70, "LA.KHAC")

                If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then


                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then

                    ' The numbering follows the same order as the section and the schedule, so
                    ' each circled number points to the same schedule row in all three views.
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)

                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + 250 - 32, 70, "5", "LA.TEXT", 0.7)

                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + 250 - 32, 70, "6", "LA.TEXT", 0.7)

                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX - w + 70 + 1200 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX - w + 70 + 1200 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)


                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + 250 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX - w + 70 + 1200 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)


                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 250 + 200 + 58, TTCOLD_Y + 250 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX + Liv_MB.Items(k + 1).SubItems(1).Text / 2 + 990 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)
                    Addtext(TTCOLD_X + iX - w + 70 + 1200 - 200 - 84, TTCOLD_Y + HD + 170 - 32, 70, "8", "LA.TEXT", 0.7)


                End If
            End If


            '___________________________________________________________________-

            '--------------
            NewProject("TY", "Data\Template.dwg")
            ' NewProject is called again before each TY insertion. The block is placed under this
            ' row's column with the row's label text from column 0 below it.
            Insert_Block1(iX, -C_Lot - 370, "TY", TTCOLD_X, TTCOLD_Y)
            Addtext(TTCOLD_X + iX - 20, TTCOLD_Y - C_Lot - 533, 100, KyHieu, "LA.TEXT", 0.7)
        Next
        ''___________________________________________________________________
        Dim chieudai_MB1 As Integer
        ' After the loop, the bars running the full length are drawn once. The origin is the same
        ' one the loop used, because chieudai_MB1 and DAY_PHAI give the same values.
        chieudai_MB1 = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString())

        Dim TTy_X As Decimal = pt.X - chieudai_MB1 - DAY_PHAI - 2000
        Dim TTy_Y As Decimal = 0 + pt.Y
        Dim KtraDuongDiNghieng = Liv_MB.Items.Count - 1
        Dim y1 As Integer = Liv_MB.Items(0).SubItems(3).Text

        ' There are two bottom loops. The first spans the list extents (-BT_TRAI1 to length +
        ' BT_GIUA), raised 10; the second spans the text-box extents (-DAY_TRAI to length +
        ' DAY_PHAI). Both have ends chamfered by 40 over 30.
        Polyline4_BT(TTy_X - BT_TRAI1 + 70 + 25, TTy_Y + 75 + 10, TTy_X - BT_TRAI1 + 30 + 25, TTy_Y + 45 + 10, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 30 - 25, TTy_Y + 45 + 10, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 70 - 25, TTy_Y + 75 + 10, "LA.TC", 0)


        Polyline4_BT(TTy_X - DAY_TRAI + 70, TTy_Y + 75, TTy_X - DAY_TRAI + 30, TTy_Y + 45, TTy_X + chieudai_MB1 + DAY_PHAI - 30, TTy_Y + 45, TTy_X + chieudai_MB1 + DAY_PHAI - 70, TTy_Y + 75, "LA.TC", 0)

        Dim XXX1 As Double = 55
        Dim FIT11 As Double = 70
        ' The top bar rises at -BT_TRAI1 + 55, turns with a 70-unit chamfer, runs at HD - 55 and
        ' comes down 55 inside the far list extent. The last argument works out to -0.4142, as
        ' with the stem loops.
        AddPolylinethep3canh(TTy_X - BT_TRAI1 + 55, TTy_Y + 55, TTy_X - BT_TRAI1 + 55, TTy_Y + HD - 125, TTy_X - BT_TRAI1 + 55 + 70, TTy_Y + HD - XXX1, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 125, TTy_Y + HD - XXX1, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 55, TTy_Y + HD - 125, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 55, TTy_Y + 55, "LA.TC", 0, -(FIT11 / 3.4142) / (FIT11 / 1.4142))

        'kichthuoc
        AddDim(TTy_X - DAY_TRAI - 250, TTy_Y - C_Lot, TTy_X - DAY_TRAI - 250, TTy_Y, TTy_X - DAY_TRAI - 250 - 150, TTy_Y, 90)
        ' The vertical chains on both ends match the section's: the C_Lot band, h1, h2 and the
        ' rest up to HD. Each sits 250 outside the DAY_ extension, with the overall height pushed
        ' C further out.
        AddDim(TTy_X - DAY_TRAI - 250, TTy_Y, TTy_X - DAY_TRAI - 250, TTy_Y + h1, TTy_X - DAY_TRAI - 250 - 150, TTy_Y, 90)
        AddDim(TTy_X - DAY_TRAI - 250, TTy_Y + h1, TTy_X - DAY_TRAI - 250, TTy_Y + h1 + h2, TTy_X - DAY_TRAI - 250 - 150, TTy_Y, 90)
        AddDim(TTy_X - DAY_TRAI - 250, TTy_Y + h1 + h2, TTy_X - DAY_TRAI - 250, TTy_Y + HD, TTy_X - DAY_TRAI - 250 - 150, TTy_Y, 90)
        AddDim(TTy_X - DAY_TRAI - 250, TTy_Y, TTy_X - DAY_TRAI - 250, TTy_Y + HD, TTy_X - DAY_TRAI - 250 - C - 150, TTy_Y, 90)
        '___________________________________________________________________
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y - C_Lot, TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y, TTy_X + chieudai_MB1 + DAY_PHAI + 250 + 150, TTy_Y, 90)
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y, TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + h1, TTy_X + chieudai_MB1 + DAY_PHAI + 250 + 150, TTy_Y, 90)
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + h1, TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + h1 + h2, TTy_X + chieudai_MB1 + DAY_PHAI + 250 + 150, TTy_Y, 90)
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + h1 + h2, TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + HD, TTy_X + chieudai_MB1 + DAY_PHAI + 250 + 150, TTy_Y, 90)
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y, TTy_X + chieudai_MB1 + DAY_PHAI + 250, TTy_Y + HD, TTy_X + chieudai_MB1 + DAY_PHAI + 250 + C + 150, TTy_Y, 90)
        '______________________________________________________________________
        AddDim(TTy_X - DAY_TRAI - C_Lot, TTy_Y - 250, TTy_X - DAY_TRAI, TTy_Y - 250, TTy_X, TTy_Y - 250 - 150, 0)
        ' The horizontal chain dimensions each overhang and each DAY_ extension. The full length
        ' is already dimensioned inside the loop.
        AddDim(TTy_X - DAY_TRAI, TTy_Y - 250, TTy_X, TTy_Y - 250, TTy_X, TTy_Y - 250 - 150, 0)
        AddDim(TTy_X + chieudai_MB1 + DAY_PHAI, TTy_Y - 250, TTy_X + chieudai_MB1 + DAY_PHAI + C_Lot, TTy_Y - 250, TTy_X, TTy_Y - 250 - 150, 0)
        AddDim(TTy_X + chieudai_MB1, TTy_Y - 250, TTy_X + chieudai_MB1 + DAY_PHAI, TTy_Y - 250, TTy_X, TTy_Y - 250 - 150, 0)

        'ki tu thep trai
        Insert_Block1(-880 - DAY_TRAI, 0, "CAODO", TTy_X, TTy_Y)
        ' The elevation markers at both ends carry the same "-CDM" and "-(CDM - HD)" texts as the
        ' section, placed 880 left of and 470 right of the DAY_ extensions.
        Addtext(TTy_X - 880 - DAY_TRAI + 107, TTy_Y + 62, 70, "-" & CDM, "LA.TEXT", 0.7)

        Insert_Block1(-880 - DAY_TRAI, HD, "CAODO", TTy_X, TTy_Y)
        Addtext(TTy_X - 880 - DAY_TRAI + 107, TTy_Y + HD + 62, 70, "-" & (CDM - HD), "LA.TEXT", 0.7)

        Insert_Block1(470 + chieudai_MB1 + DAY_PHAI, 0, "CAODO", TTy_X, TTy_Y)
        Addtext(TTy_X + 470 + chieudai_MB1 + DAY_PHAI + 107, TTy_Y + 62, 70, "-" & CDM, "LA.TEXT", 0.7)

        Insert_Block1(470 + chieudai_MB1 + DAY_PHAI, HD, "CAODO", TTy_X, TTy_Y)
        Addtext(TTy_X + 470 + chieudai_MB1 + DAY_PHAI + 107, TTy_Y + HD + 62, 70, "-" & (CDM - HD), "LA.TEXT", 0.7)
        'ch la_________________________
        Addtext(TTy_X + chieudai_MB1 / 2 - 800, TTy_Y - 850, 100, "%%u" & "MÓNG " & ToUnicode(TenCauKien, True, False) & " (SL: " & SoLuong & ")" & "L= " & Math.Round(chieudai_MB1 / 1000, 3) & " m", "LA.TEXT", 0.7)

        ' The optional sets are drawn along the length. The second top row is a line at HD - 110,
        ' the second bottom row is a copy of the list-extent loop raised 55, and the middle set is
        ' a line at HD / 2 with circles every 400.
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then


        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            VeDoanThang(-BT_TRAI1 + 55, HD - 110, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD - 110, "LA.TC", TTy_X, TTy_Y)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            Polyline4_BT(TTy_X - BT_TRAI1 + 70 + 25, TTy_Y + 75 + 10 + 55, TTy_X - BT_TRAI1 + 30 + 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 30 - 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 70 - 25, TTy_Y + 75 + 10 + 55, "LA.TC", 0)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            VeDoanThang(-BT_TRAI1 + 55, HD - 110, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD - 110, "LA.TC", TTy_X, TTy_Y)

            Polyline4_BT(TTy_X - BT_TRAI1 + 70 + 25, TTy_Y + 75 + 10 + 55, TTy_X - BT_TRAI1 + 30 + 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 30 - 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 70 - 25, TTy_Y + 75 + 10 + 55, "LA.TC", 0)


        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            VeDoanThang(-BT_TRAI1 + 55, HD / 2, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD / 2, "LA.TC", TTy_X, TTy_Y)

            Dim Slai48 As Integer


            ' For example, a length of 6000 gives (6000 - 110) / 400 = 14.7, plus 1 = 15.7, so 16
            ' circles, starting 70 inside -BT_TRAI1 at HD / 2 + 15.
            Slai48 = ((chieudai_MB1 - 110) / 400) + 1
            VeDuongTron_Hacth_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai48, 400)
            VeDuongTron_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai48, 400)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            VeDoanThang(-BT_TRAI1 + 55, HD - 110, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD - 110, "LA.TC", TTy_X, TTy_Y)

            '---
            VeDoanThang(-BT_TRAI1 + 55, HD / 2, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD / 2, "LA.TC", TTy_X, TTy_Y)

            Dim Slai481 As Integer


            Slai481 = ((chieudai_MB1 - 110) / 400) + 1
            VeDuongTron_Hacth_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai481, 400)
            VeDuongTron_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai481, 400)

        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            Polyline4_BT(TTy_X - BT_TRAI1 + 70 + 25, TTy_Y + 75 + 10 + 55, TTy_X - BT_TRAI1 + 30 + 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 30 - 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 70 - 25, TTy_Y + 75 + 10 + 55, "LA.TC", 0)
            '---
            VeDoanThang(-BT_TRAI1 + 55, HD / 2, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD / 2, "LA.TC", TTy_X, TTy_Y)
            Dim Slai482 As Integer
            Slai482 = ((chieudai_MB1 - 110) / 400) + 1
            VeDuongTron_Hacth_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai482, 400)
            VeDuongTron_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai482, 400)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

            VeDoanThang(-BT_TRAI1 + 55, HD - 110, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD - 110, "LA.TC", TTy_X, TTy_Y)

            Polyline4_BT(TTy_X - BT_TRAI1 + 70 + 25, TTy_Y + 75 + 10 + 55, TTy_X - BT_TRAI1 + 30 + 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 30 - 25, TTy_Y + 45 + 10 + 55, TTy_X + chieudai_MB1 + BT_PHAI - BT_TRAI - 70 - 25, TTy_Y + 75 + 10 + 55, "LA.TC", 0)
            VeDoanThang(-BT_TRAI1 + 55, HD / 2, chieudai_MB1 + BT_PHAI - BT_TRAI - 55, HD / 2, "LA.TC", TTy_X, TTy_Y)

            Dim Slai4811 As Integer


            Slai4811 = ((chieudai_MB1 - 110) / 400) + 1
            VeDuongTron_Hacth_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai4811, 400)
            VeDuongTron_Array(TTy_X - BT_TRAI1 + 70, TTy_Y + HD / 2 + 15, 15, "LA.TC", 0, 0, Slai4811, 400)

        End If

        '------------

        Close()

    End Sub




End Class
