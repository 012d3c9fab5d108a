' Draws a beam cross section with its reinforcement into the active AutoCAD drawing from the
' values typed into this form, then draws a bar schedule beside it. Ve_dam_mat_cat first asks for
' an insertion point, then reads every text box as a Decimal. It issues all geometry through
' helper routines in mdl_ve and mdl_Add_Dim_cao_chu; each takes coordinates relative to a base
' point plus a layer name. The section depends on the slab option buttons and on the Check_thep3,
' Check_thep4 and Check_thep6 boxes. The schedule is placed 2000 units to the right of the pick
' point, and its layout depends on tongcheck and on whether As6 is zero. The routine ends by
' passing every parsed input to Add_Line_With_XData_MCD, after all visible geometry has been
' drawn.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class Main_Dam_Mat_Cat
    Inherits Form

    ''' <summary>
    ''' Builds the whole output in one pass and returns nothing: section outline, bars, leaders,
    ''' dimensions and title first, then the header block and schedule rows, and last the data line.
    ''' Inputs go straight from the text boxes into coordinates, so the pick prompt must finish
    ''' first, because every section coordinate is offset from mdl_ve.pt.
    ''' </summary>
    Sub Ve_dam_mat_cat()
        ' Applies to the whole routine: any statement that throws is skipped and execution resumes
        ' at the next one. A blank or non-numeric box makes its CDec fail, so that variable keeps
        ' the Decimal default of 0 and the drawing still goes ahead with the remaining values. A
        ' failing helper call is passed over the same way.
        On Error Resume Next
        ' The picked point is stored in mdl_ve.pt. Every section coordinate below is relative
        ' to pt.X, pt.Y, with x=0 the left face and y=0 the underside.
        Call mdl_ve.ChonDiemChen(Point3d.Origin, mdl_ve.pt, "Chọn vị trí đặt mặt cắt dầm...")

        ' L feeds only bar lengths, bar counts and the titles, not the section outline; H, H1, Hs,
        ' H2, B and cover set the outline. CDec parses with the current culture's number format.
        Dim L As Decimal = CDec(L_Dam.Text)
        Dim H As Decimal = CDec(H_Dam.Text)
        Dim H1 As Decimal = CDec(H1_Dam.Text)
        Dim Hs As Decimal = CDec(Hs_Dam.Text)
        Dim H2 As Decimal = CDec(H2_Dam.Text)
        Dim B As Decimal = CDec(B_Dam.Text)
        Dim B1 As Decimal = CDec(B1_Dam.Text)
        Dim cover As Decimal = CDec(betongbaove_Dam.Text)
        Dim ten As String = Ten_Dam.Text
        Dim SoLuong As Decimal = CDec(so_luong_dam.Text)
        ' The As fields come in pairs: each single-digit field is joined with its doubled partner
        ' in a leader label below (As1 with As11 for mark 1, and so on). As5, As55 and As555 feed
        ' label T5 and the mark D count, and As7 and As77 feed T7 and the mark 6 count.
        Dim As1 As Decimal = CDec(fa1.Text)
        Dim As2 As Decimal = CDec(fa2.Text)
        Dim As3 As Decimal = CDec(fa3.Text)
        Dim As4 As Decimal = CDec(fa4.Text)
        Dim As5 As Decimal = CDec(fa5.Text)
        Dim As11 As Decimal = CDec(fa11.Text)
        Dim As22 As Decimal = CDec(fa22.Text)
        Dim As33 As Decimal = CDec(fa33.Text)
        Dim As44 As Decimal = CDec(fa44.Text)
        Dim As55 As Decimal = CDec(fa55.Text)
        Dim As555 As Decimal = CDec(fa555.Text)
        Dim As6 As Decimal = CDec(fa6.Text)
        Dim As66 As Decimal = CDec(fa66.Text)
        Dim As7 As Decimal = CDec(fa7.Text)
        Dim As77 As Decimal = CDec(fa77.Text)


        ' %%c is AutoCAD's text code for the diameter symbol, so As1 = 3 and As11 = 20 give
        ' "3%%c20", shown as 3, a diameter sign and 20. A Decimal keeps the scale it was parsed
        ' with, so a box holding 20.0 prints as 20.0.
        Dim T1 As String = As1 & "%%c" & As11
        Dim T2 As String = As2 & "%%c" & As22
        Dim T3 As String = As3 & "%%c" & As33
        Dim T4 As String = As4 & "%%c" & As44
        ' The order differs from the other labels: the diameter comes first, followed by the two
        ' values that also set the mark D count. For example, As5 = 8, As55 = 150 and As555 = 200
        ' give "%%c8a150(200)".
        Dim T5 As String = "%%c" & As5 & "a" & As55 & "(" & As555 & ")"
        Dim T6 As String = As6 & "%%c" & As66
        ' T7 is printed only inside the middle-row leader label, in brackets after T6, e.g.
        ' "2%%c14(%%c10a200)".
        Dim T7 As String = "%%c" & As7 & "a" & As77

        ' S1 and S2 are how far the left and right slab stubs reach past the faces. A value of 0
        ' means that side has no stub, and the outline's out-and-back segments on that side then
        ' have zero length.
        Dim S1, S2 As Decimal
        ' One-sided slab: the left side gets a plain line at x = 0 across the band from H - H2 -
        ' Hs to H - H2. The right side reaches 50 past the face and ends at x = B + 50 with a
        ' NetCatY line over the band from H - H1 - Hs to H - H1.
        If Mot_ben_san.Checked = True Then
            S1 = 0
            Call mdl_ve.Addline1(0, Convert.ToInt32(H - H2 - Hs), 0, Convert.ToInt32(H - H2), "LA.BT", pt.X, pt.Y)
            S2 = 50
            Call mdl_ve.NetCatY(Convert.ToInt32(B + S2), Convert.ToInt32(H - H1 - Hs), Convert.ToInt32(B + S2), Convert.ToInt32(H - H1), "LA.KHAC", 10, pt.X, pt.Y)
        Else
            ' No slab: plain lines at both faces cover the same two height bands, closing the
            ' outline where the stubs would have joined it.
            If Khong_san.Checked = True Then
                S1 = 0
                S2 = 0
                Call mdl_ve.Addline1(0, Convert.ToInt32(H - H2 - Hs), 0, Convert.ToInt32(H - H2), "LA.BT", pt.X, pt.Y)
                Call mdl_ve.Addline1(Convert.ToInt32(B), Convert.ToInt32(H - H1 - Hs), Convert.ToInt32(B), Convert.ToInt32(H - H1), "LA.BT", pt.X, pt.Y)
            Else
                ' Slab on both sides: each side reaches 50 past its face and ends in a NetCatY
                ' line, at x = -50 and x = B + 50.
                S1 = 50
                S2 = 50
                Call mdl_ve.NetCatY(Convert.ToInt32(0 - S1), Convert.ToInt32(H - H2 - Hs), Convert.ToInt32(0 - S1), Convert.ToInt32(H - H2), "LA.KHAC", 10, pt.X, pt.Y)
                Call mdl_ve.NetCatY(Convert.ToInt32(B + S2), Convert.ToInt32(H - H1 - Hs), Convert.ToInt32(B + S2), Convert.ToInt32(H - H1), "LA.KHAC", 10, pt.X, pt.Y)
            End If
        End If
        ' Traces the outline counter-clockwise from the bottom-left corner. It runs along the
        ' bottom, up the right face to H - H1 - Hs, out to B + S2 and back at H - H1, up to H, and
        ' across the top. It then comes down the left face to H - H2, out to -S1, back at H - H2 -
        ' Hs, and down to the start. Example: H = 500, H1 = 0 and Hs = 100 put the right stub
        ' between y = 400 and y = 500.
        Call mdl_ve.Addline1(0, 0, Convert.ToInt32(B), 0, "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B), 0, Convert.ToInt32(B), Convert.ToInt32(H - H1 - Hs), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B), Convert.ToInt32(H - H1 - Hs), Convert.ToInt32(B + S2), Convert.ToInt32(H - H1 - Hs), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B + S2), Convert.ToInt32(H - H1), Convert.ToInt32(B), Convert.ToInt32(H - H1), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B), Convert.ToInt32(H - H1), Convert.ToInt32(B), Convert.ToInt32(H), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B), Convert.ToInt32(H), 0, Convert.ToInt32(H), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(0, Convert.ToInt32(H), 0, Convert.ToInt32(H - H2), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(0, Convert.ToInt32(H - H2), Convert.ToInt32(-S1), Convert.ToInt32(H - H2), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(-S1), Convert.ToInt32(H - H2 - Hs), 0, Convert.ToInt32(H - H2 - Hs), "LA.BT", pt.X, pt.Y)
        Call mdl_ve.Addline1(0, Convert.ToInt32(H - H2 - Hs), 0, 0, "LA.BT", pt.X, pt.Y)
        ' Drawn on LA.TD, the same layer as the bar dots, from the full rectangle (0,0) to (B,H)
        ' together with the cover value.
        Call mdl_ve.VeDaiHCN(0, 0, Convert.ToInt32(B), Convert.ToInt32(H), "LA.TD", 2, Convert.ToDouble(cover), pt.X, pt.Y)


        ' Top row of bars: the first bar sits cover + 15 in from the left face and down from the
        ' top. The row spans B - 2*cover - 30, so it ends at B - cover - 15, the same x the leader
        ' verticals use below. With B = 220 and cover = 25, the bars run from x = 40 to x = 180 at
        ' y = H - 40. Convert.ToInt32 on a Decimal rounds halves to even.
        Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 15), 10, "LA.TD", "LA.TC", Convert.ToInt32(As1), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
        ' Bottom row mirrors the top row: same x range, at y = cover + 15 above the underside.
        Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 15), 10, "LA.TD", "LA.TC", Convert.ToInt32(As2), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
        ' Rows 3 and 4 sit 40 units inside rows 1 and 2. Each is drawn only when its own box is
        ' ticked; the nested tests cover all four combinations and draw nothing when neither box
        ' is ticked.
        If (Check_thep3.Checked) And (Check_thep4.Checked) Then
            Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 15 - 40), 10, "LA.TD", "LA.TC", Convert.ToInt32(As3), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
            Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 15 + 40), 10, "LA.TD", "LA.TC", Convert.ToInt32(As4), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
        Else
            If (Check_thep3.Checked) And (Check_thep4.Checked = False) Then
                Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 15 - 40), 10, "LA.TD", "LA.TC", Convert.ToInt32(As3), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
            Else
                If (Check_thep3.Checked = False) And (Check_thep4.Checked = True) Then
                    Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 15 + 40), 10, "LA.TD", "LA.TC", Convert.ToInt32(As4), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
                Else

                End If
            End If
        End If
        ' The middle row and its leader are drawn only when Check_thep6 is ticked, whatever As6
        ' holds.
        If Check_thep6.Checked Then
            ' The middle row sits at half height, rounded to an integer: H = 325 gives 162.5,
            ' which rounds to even as 162. Unlike the other rows, both layer arguments are LA.TC.
            Call mdl_ve.Hacth_Array2(Convert.ToInt32(cover + 15), Convert.ToInt32(H / 2), 10, "LA.TC", "LA.TC", Convert.ToInt32(As6), 0, Convert.ToInt32(B - 2 * cover - 30), 0, pt.X, pt.Y)
            ' A width-2 polyline 9 units above the middle bars spans from the first bar position
            ' to the last.
            Call mdl_ve.AddPL22(Convert.ToInt32(cover + 15), Convert.ToInt32(H / 2 + 9), Convert.ToInt32(B - cover - 15), Convert.ToInt32(H / 2 + 9), "LA.TC", 2, pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H / 2), Convert.ToInt32(cover + 15), Convert.ToInt32(H / 2 + 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H / 2), Convert.ToInt32(B - cover - 15), Convert.ToInt32(H / 2 + 50), "LA.KHAC", pt.X, pt.Y)
            ' The leader runs left to x = -500, and the radius-62 circle is centred at -562, so
            ' the line ends on the circle's edge. The text "5,6" goes inside the circle, and T6
            ' with T7 in brackets sits 15 units above the line.
            Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H / 2 + 50), -500, Convert.ToInt32(H / 2 + 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Duong_Tron(-562, Convert.ToInt32(H / 2 + 50), pt.X, pt.Y, 62, "LA.KHAC")
            Call mdl_ve.AddTextSXC(-601, Convert.ToInt32(H / 2 + 50 - 31), "5,6", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            Call mdl_ve.AddTextSXC(-485, Convert.ToInt32(H / 2 + 50 + 15), T6 & "(" & T7 & ")", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        Else

        End If
        ' Row 1 leader: verticals rise from the two outer top bars to 100 above the section, then
        ' one horizontal runs left to x = -250. Circle 1 is centred 62 further left at -312, so
        ' the horizontal ends on its edge. Text offsets of -31 and +15 put the mark inside the
        ' circle and the label above the line.
        Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 15), Convert.ToInt32(cover + 15), Convert.ToInt32(H + 100), "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H - cover - 15), Convert.ToInt32(B - cover - 15), Convert.ToInt32(H + 100), "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H + 100), -250, Convert.ToInt32(H + 100), "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Duong_Tron(-312, Convert.ToInt32(H + 100), pt.X, pt.Y, 62, "LA.KHAC")
        Call mdl_ve.AddTextSXC(-331, Convert.ToInt32(H + 100 - 31), "1", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        Call mdl_ve.AddTextSXC(-235, Convert.ToInt32(H + 100 + 15), T1, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        ' Row 2 leader is drawn the same way, but drops to y = -100 below the section, with its
        ' circle and label at that height.
        Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 15), -100, "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 15), Convert.ToInt32(B - cover - 15), -100, "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), -100, -250, -100, "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Duong_Tron(-312, -100, pt.X, pt.Y, 62, "LA.KHAC")
        Call mdl_ve.AddTextSXC(-331, -131, "2", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        Call mdl_ve.AddTextSXC(-235, -85, T2, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        ' Mark D leader is horizontal at y = 90, starting at the inner cover line x = B - cover
        ' and running right to B + 400. The circle centre at B + 462.5 puts its left edge at B +
        ' 400.5. T5 is written from x = B + 15, just above the line.
        Call mdl_ve.Addline1(Convert.ToInt32(B - cover), 90, Convert.ToInt32(B + 400), 90, "LA.KHAC", pt.X, pt.Y)
        Call mdl_ve.Duong_Tron(B + 400 + 62.5, 90, pt.X, pt.Y, 62, "LA.KHAC")
        Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 400 + 39), 90 - 31, "D", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 15), 90 + 15, T5, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        ' Rows 3 and 4 leaders use the same four checkbox cases as the bar rows, so a leader
        ' appears only where its bars were drawn.
        If (Check_thep3.Checked) And (Check_thep4.Checked) Then
            ' Row 3 leader starts at that row's y, H - cover - 55 (equal to H - cover - 15 - 40),
            ' and drops 50 further. It then runs right to B + 400, so circle 3 sits on the right
            ' side, unlike the circles for rows 1 and 2.
            Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55), Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H - cover - 55), Convert.ToInt32(B - cover - 15), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55 - 50), Convert.ToInt32(B + 400), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Duong_Tron(B + 400 + 62.5, Convert.ToInt32(H - cover - 55 - 50), pt.X, pt.Y, 62, "LA.KHAC")
            Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 400 + 39), Convert.ToInt32(H - cover - 55 - 50 - 31), "3", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 150), Convert.ToInt32(H - cover - 55 - 50 + 15), T3, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            ' Row 4 leader starts at cover + 55 and rises 50 before turning left to x = -250, so
            ' circle 4 sits on the left with circles 1 and 2.
            Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 55), Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55), Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55 + 50), -250, Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
            Call mdl_ve.Duong_Tron(-312, Convert.ToInt32(cover + 55 + 50), pt.X, pt.Y, 62, "LA.KHAC")
            Call mdl_ve.AddTextSXC(-331, Convert.ToInt32(cover + 55 + 50 - 31), "4", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            Call mdl_ve.AddTextSXC(-235, Convert.ToInt32(cover + 55 + 50 + 15), T4, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
        Else
            If (Check_thep3.Checked) And (Check_thep4.Checked = False) Then
                Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55), Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
                Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(H - cover - 55), Convert.ToInt32(B - cover - 15), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
                Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(H - cover - 55 - 50), Convert.ToInt32(B + 400), Convert.ToInt32(H - cover - 55 - 50), "LA.KHAC", pt.X, pt.Y)
                Call mdl_ve.Duong_Tron(B + 400 + 62.5, Convert.ToInt32(H - cover - 55 - 50), pt.X, pt.Y, 62, "LA.KHAC")
                Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 400 + 39), Convert.ToInt32(H - cover - 55 - 50 - 31), "3", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
                Call mdl_ve.AddTextSXC(Convert.ToInt32(B + 150), Convert.ToInt32(H - cover - 55 - 50 + 15), T3, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            Else
                If (Check_thep3.Checked = False) And (Check_thep4.Checked) Then
                    Call mdl_ve.Addline1(Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 55), Convert.ToInt32(cover + 15), Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
                    Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55), Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
                    Call mdl_ve.Addline1(Convert.ToInt32(B - cover - 15), Convert.ToInt32(cover + 55 + 50), -250, Convert.ToInt32(cover + 55 + 50), "LA.KHAC", pt.X, pt.Y)
                    Call mdl_ve.Duong_Tron(-312, Convert.ToInt32(cover + 55 + 50), pt.X, pt.Y, 62, "LA.KHAC")
                    Call mdl_ve.AddTextSXC(-331, Convert.ToInt32(cover + 55 + 50 - 31), "4", 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
                    Call mdl_ve.AddTextSXC(-235, Convert.ToInt32(cover + 55 + 50 + 15), T4, 65, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
                Else

                End If
            End If
        End If


        ' Draws a line at x = B1 from 250 below the section to 250 above it, on LA.TRUC, with
        ' ByLayer and 0.03 passed to Addline3.
        Call mdl_ve.Addline3(Convert.ToInt32(B1), -250, Convert.ToInt32(B1), Convert.ToInt32(H + 250), "LA.TRUC", "ByLayer", 0.03, pt.X, pt.Y)

        ' The dimension from the left face to B1 is skipped when B1 is 0, because it would have
        ' zero length.
        If B1 = 0 Then

        Else
            ' Both width dimensions measure points on y = -300. This one passes -250 where the
            ' overall width below passes -350, so the two dimension lines are drawn at different
            ' heights.
            Call mdl_Add_Dim_cao_chu.Dim_X_Up(0, -300, Convert.ToInt32(B1), -300, 0, -250, 0, pt.X, pt.Y)

        End If


        Call mdl_Add_Dim_cao_chu.Dim_X_Up(0, -300, Convert.ToInt32(B), -300, 0, -350, 0, pt.X, pt.Y)

        ' Height dimension from y = 0 to H, placed at x = B + 675. That is 150 beyond the right
        ' edge of the mark D and row 3 circles at about B + 525; 90 is passed for the vertical
        ' direction.
        Call mdl_Add_Dim_cao_chu.Dim_Y_Left(Convert.ToInt32(B + 525 + 150), 0, Convert.ToInt32(B + 525 + 150), Convert.ToInt32(H), Convert.ToInt32(B + 525 + 150), 0, 90, pt.X, pt.Y)
        ' %%u is AutoCAD's underline toggle, so the caption is underlined. For example, ten =
        ' "D1", SoLuong = 2 and L = 5000 give "DẦM D1 (SL: 2 L=5000)" below the section.
        Call mdl_ve.AddTextSXC(-300, -500, "%%u" & "DẦM " & ten & " " & "(SL: " & SoLuong & " " & "L=" & L & ")", 70, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

        ' Schedule origin: 2000 units right of the pick point, at the same height. All schedule
        ' geometry from here on is relative to p1 and p2, not to pt.
        Dim p1 As Decimal = pt.X + 2000
        Dim p2 As Decimal = pt.Y
        ' Runs before Insert_Block1, which inserts a block by the same name, TIEUDE.BTKD, into the
        ' drawing.
        Call Mat_Bang_Dam.DrawGrids2.NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        ' The block is offset (-150, 440) from the schedule origin; the -150 matches the table's
        ' left column line.
        Call mdl_ve.Insert_Block1(-150, 440, "TIEUDE.BTKD", Convert.ToInt32(p1), Convert.ToInt32(p2))

        ' tong selects one of four table layouts, 0 to 3. Any other value, including a fraction,
        ' matches no branch, and the schedule then gets only the column lines and the rotated
        ' name.
        Dim tong As Decimal = CDec(tongcheck.Text)

        ' sach is the number of 90-unit rows below the first two, with one more row added when As6
        ' is non-zero. For example, tong = 1 with As6 = 2 gives sach = 2, so the columns run from
        ' y = 90 down to -(180 + 180) = -360, which is where that layout draws its bottom line.
        Dim sach As Decimal
        If As6 = 0 Then
            sach = tong
        Else
            sach = tong + 1
        End If

        ' All ten column lines, at fixed x positions from -150 to 1740, share this length. The row
        ' loops below draw no horizontal lines in the -150 to 0 column or the 100 to 705 column;
        ' only the full bottom line crosses them.
        Call mdl_ve.Addline1(-150, 90, -150, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(0, 90, 0, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(100, 90, 100, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

        Call mdl_ve.Addline1(705, 90, 705, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(830, 90, 830, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

        Call mdl_ve.Addline1(1050, 90, 1050, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(1175, 90, 1175, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(1300, 90, 1300, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

        Call mdl_ve.Addline1(1520, 90, 1520, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
        Call mdl_ve.Addline1(1740, 90, 1740, Convert.ToInt32(-(180 + (sach * 90))), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

        ' Rotated 90 degrees, so the beam name and count read upward inside the leftmost column.
        Call mdl_ve.AddTextSXC(-60, -140, ten & " " & "(SL: " & SoLuong & ")", 25, "LA.TEXT", 0.7, 90, Convert.ToInt32(p1), Convert.ToInt32(p2))


        ' Layout for tong = 0: row lines at y = 0 and -90, drawn only from x 0 to 100 and from 705
        ' to 1740, then a full-width bottom line at -180. Each bar mark below goes into the row at
        ' p2 minus a multiple of 90.
        If tong = 0 Then

            For i As Decimal = 0 To 1
                Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Next

            Dim i2 As Decimal = 2
            Call mdl_ve.Addline1(-150, Convert.ToInt32(-90 * i2), 1740, Convert.ToInt32(-90 * i2), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

            ' heso is the same constant in every branch. Each tren_dam value is that mark's
            ' length-times-count product multiplied by heso and by the square of the mark's
            ' diameter field, rounded to two decimals.
            Dim heso As Decimal = 0.00000616537558266997D
            ' Mark 1 lengths are measured inside the cover. L = 5000, H = 500 and cover = 25 give
            ' M = 4950 and N = 450, and Duong_kinh_1 = 4950 + 2*450 = 5850.
            Dim M_dam_1 As Decimal = L - 2 * cover
            Dim N_dam_1 As Decimal = H - 2 * cover
            Dim F_dam_1 As Decimal = As11
            Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
            Dim so_luong_1 As Decimal = As1
            ' This is the count field multiplied by the number of beams, e.g. As1 = 3 and SoLuong
            ' = 2 give 6.
            Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
            Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
            Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

            ' Mark 1 goes in the row at the schedule origin, with N passed both before and after
            ' M.
            Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

            Dim M_dam_2 As Decimal = L - 2 * cover
            Dim N_dam_2 As Decimal = As22
            Dim ChiSoDamTren_2 As Decimal = M_dam_2
            Dim so_luong_2 As Decimal = As2
            Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
            Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
            Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

            ' Mark 2 goes one row down. Add_TK_Type1_Ex_MD receives a single straight length and
            ' diameter As22, unlike the three-length call used for mark 1.
            Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

            Dim M_dam_3 As Decimal = L - 2 * cover
            Dim N_dam_3 As Decimal = H - 2 * cover
            Dim F_dam_3 As Decimal = As33
            Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
            Dim so_luong_3 As Decimal = As3
            Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
            Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
            Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

            ' Rows for marks 3 and 4 depend only on whether their count field is non-zero, not on
            ' the Check_thep3 and Check_thep4 boxes used in the section.
            If As3 = 0 Then

            Else
                ' In this layout, mark 3 is placed at row offset -180.
                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 180, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

            End If

            Dim M_dam_4 As Decimal = L - 2 * cover
            Dim N_dam_4 As Decimal = As44
            Dim ChiSoDamTren_4 As Decimal = M_dam_4
            Dim so_luong_4 As Decimal = As4
            Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
            Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
            Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

            If As4 = 0 Then

            Else
                ' Mark 4 is placed at row offset -270.
                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

            End If

            ' Mark D sizes are the clear height and width inside the cover, and C_5 is their
            ' perimeter plus 120. H = 500, B = 220 and cover = 25 give 2*450 + 2*170 + 120 = 1360.
            Dim M_dam_5 As Decimal = H - 2 * cover
            Dim N_dam_5 As Decimal = B - 2 * cover
            Dim B2_5 As Decimal = As5
            Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
            ' The mark D count is L divided by the average of As55 and As555, rounded, plus one. L
            ' = 5000, As55 = 150 and As555 = 200 give 5000 / 175 = 28.57, rounded to 29, plus 1 =
            ' 30. Math.Round on a Decimal rounds halves to even, so 28.5 becomes 28. A zero sum
            ' throws divide-by-zero, which On Error Resume Next passes over.
            Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
            Dim so_luong_5 As Decimal = h2_5 * SoLuong
            Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
            Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
            Dim R_5 As Decimal
            ' R_5 is 50 when As5 is 6 or 8, and 100 for any other value, including 0 from an empty
            ' box.
            If B2_5 = 6 Then
                R_5 = 50
            Else
                If B2_5 = 8 Then
                    R_5 = 50
                Else
                    R_5 = 100
                End If
            End If

            ' In this layout, mark D is placed at row offset -180.
            Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 180, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)


            ' Mark 5 uses the middle-row fields: count As6, diameter As66, and straight length L -
            ' 2*cover.
            Dim M_dam_6 As Decimal = L - 2 * cover
            Dim N_dam_6 As Decimal = As66
            Dim ChiSoDamTren_6 As Decimal = M_dam_6
            Dim so_luong_66 As Decimal = As6
            Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
            Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
            Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

            ' Mark 5 is drawn only when As6 is non-zero, so the table entry follows the field's
            ' value, not Check_thep6.
            If As6 = 0 Then

            Else
                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

            End If

            ' Mark 6: R_7 is the clear width B - 2*cover, and L_7 adds 100 to it. So_7 is L / As77
            ' rounded half-to-even, e.g. 5000 / 200 = 25. A zero As77 throws, and the statement is
            ' skipped.
            Dim R_7 As Decimal = B - 2 * cover
            Dim N_dam_7 As Decimal = As7
            Dim L_7 As Decimal = R_7 + 100
            Dim So_7 As Decimal = Math.Round(L / As77, 0)
            Dim so_luong_7 As Decimal = So_7 * SoLuong
            Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
            Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

            ' Gated on As6, not on As7, so mark 6 is listed exactly when mark 5 is.
            If As6 = 0 Then

            Else
                ' Add_TK_Type3_MCD receives R_7 and a fixed 50, not L_7, plus the diameter, the
                ' per-beam count and SoLuong.
                Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 450, 6, R_7, 50, N_dam_7, So_7, SoLuong)

            End If

        ElseIf tong = 1 Then

            ' For tong = 1 the layout depends on As6: with no middle bars, three row lines end at
            ' a bottom line of -270; otherwise four row lines end at -360.
            If As6 = 0 Then

                For i As Decimal = 0 To 2
                    Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                    Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Next

                Dim i2 As Decimal = 3
                Call mdl_ve.Addline1(-150, Convert.ToInt32(-90 * i2), 1740, Convert.ToInt32(-90 * i2), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

                Dim heso As Decimal = 0.00000616537558266997D
                Dim M_dam_1 As Decimal = L - 2 * cover
                Dim N_dam_1 As Decimal = H - 2 * cover
                Dim F_dam_1 As Decimal = As11
                Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
                Dim so_luong_1 As Decimal = As1
                Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
                Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
                Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

                ' Row offsets in this layout: mark 1 at 0, mark 2 at -90, mark D at -180, and
                ' marks 3 and 4 at -270.
                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

                Dim M_dam_2 As Decimal = L - 2 * cover
                Dim N_dam_2 As Decimal = As22
                Dim ChiSoDamTren_2 As Decimal = M_dam_2
                Dim so_luong_2 As Decimal = As2
                Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
                Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
                Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

                Dim M_dam_3 As Decimal = L - 2 * cover
                Dim N_dam_3 As Decimal = H - 2 * cover
                Dim F_dam_3 As Decimal = As33
                Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
                Dim so_luong_3 As Decimal = As3
                Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
                Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
                Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

                If As3 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 270, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

                End If

                Dim M_dam_4 As Decimal = L - 2 * cover
                Dim N_dam_4 As Decimal = As44
                Dim ChiSoDamTren_4 As Decimal = M_dam_4
                Dim so_luong_4 As Decimal = As4
                Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
                Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
                Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

                If As4 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

                End If

                Dim M_dam_5 As Decimal = H - 2 * cover
                Dim N_dam_5 As Decimal = B - 2 * cover
                Dim B2_5 As Decimal = As5
                Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
                Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
                Dim so_luong_5 As Decimal = h2_5 * SoLuong
                Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
                Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
                Dim R_5 As Decimal
                If B2_5 = 6 Then
                    R_5 = 50
                Else
                    If B2_5 = 8 Then
                        R_5 = 50
                    Else
                        R_5 = 100
                    End If
                End If

                Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 180, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)

                Dim M_dam_6 As Decimal = L - 2 * cover
                Dim N_dam_6 As Decimal = As66
                Dim ChiSoDamTren_6 As Decimal = M_dam_6
                Dim so_luong_66 As Decimal = As6
                Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
                Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
                Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

                ' As6 is 0 throughout this branch, so the mark 5 and mark 6 calls here never run.
                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

                End If

                Dim R_7 As Decimal = B - 2 * cover
                Dim N_dam_7 As Decimal = As7
                Dim L_7 As Decimal = R_7 + 100
                Dim So_7 As Decimal = Math.Round(L / As77, 0)
                Dim so_luong_7 As Decimal = So_7 * SoLuong
                Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
                Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 450, 6, R_7, 50, N_dam_7, So_7, SoLuong)

                End If

            Else

                ' With middle bars, four row lines (y = 0 to -270) and a bottom line at -360 make
                ' room for marks 5 and 6.
                For i As Decimal = 0 To 3
                    Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                    Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Next

                Dim i2 As Decimal = 4
                Call mdl_ve.Addline1(-150, Convert.ToInt32(-90 * i2), 1740, Convert.ToInt32(-90 * i2), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

                Dim heso As Decimal = 0.00000616537558266997D
                Dim M_dam_1 As Decimal = L - 2 * cover
                Dim N_dam_1 As Decimal = H - 2 * cover
                Dim F_dam_1 As Decimal = As11
                Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
                Dim so_luong_1 As Decimal = As1
                Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
                Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
                Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

                ' The per-mark values match the tong = 0 branch; only the row offsets passed to
                ' the table routines differ.
                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

                Dim M_dam_2 As Decimal = L - 2 * cover
                Dim N_dam_2 As Decimal = As22
                Dim ChiSoDamTren_2 As Decimal = M_dam_2
                Dim so_luong_2 As Decimal = As2
                Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
                Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
                Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

                Dim M_dam_3 As Decimal = L - 2 * cover
                Dim N_dam_3 As Decimal = H - 2 * cover
                Dim F_dam_3 As Decimal = As33
                Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
                Dim so_luong_3 As Decimal = As3
                Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
                Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
                Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

                If As3 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 270, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

                End If

                Dim M_dam_4 As Decimal = L - 2 * cover
                Dim N_dam_4 As Decimal = As44
                Dim ChiSoDamTren_4 As Decimal = M_dam_4
                Dim so_luong_4 As Decimal = As4
                Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
                Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
                Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

                If As4 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

                End If

                Dim M_dam_5 As Decimal = H - 2 * cover
                Dim N_dam_5 As Decimal = B - 2 * cover
                Dim B2_5 As Decimal = As5
                Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
                Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
                Dim so_luong_5 As Decimal = h2_5 * SoLuong
                Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
                Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
                Dim R_5 As Decimal
                If B2_5 = 6 Then
                    R_5 = 50
                Else
                    If B2_5 = 8 Then
                        R_5 = 50
                    Else
                        R_5 = 100
                    End If
                End If

                Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 180, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)

                Dim M_dam_6 As Decimal = L - 2 * cover
                Dim N_dam_6 As Decimal = As66
                Dim ChiSoDamTren_6 As Decimal = M_dam_6
                Dim so_luong_66 As Decimal = As6
                Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
                Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
                Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

                If As6 = 0 Then

                Else
                    ' In this layout, mark 5 goes at -270 and mark 6 at -360.
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

                End If

                Dim R_7 As Decimal = B - 2 * cover
                Dim N_dam_7 As Decimal = As7
                Dim L_7 As Decimal = R_7 + 100
                Dim So_7 As Decimal = Math.Round(L / As77, 0)
                Dim so_luong_7 As Decimal = So_7 * SoLuong
                Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
                Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 360, 6, R_7, 50, N_dam_7, So_7, SoLuong)

                End If
            End If
        ElseIf tong = 2 Then


            ' For tong = 2 without middle bars, four row lines end at a bottom line of -360. Mark
            ' 4 moves down to -360, while mark 3 stays at -270.
            If As6 = 0 Then

                For i As Decimal = 0 To 3
                    Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                    Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Next

                Dim i2 As Decimal = 4
                Call mdl_ve.Addline1(-150, Convert.ToInt32(-90 * i2), 1740, Convert.ToInt32(-90 * i2), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

                Dim heso As Decimal = 0.00000616537558266997D
                Dim M_dam_1 As Decimal = L - 2 * cover
                Dim N_dam_1 As Decimal = H - 2 * cover
                Dim F_dam_1 As Decimal = As11
                Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
                Dim so_luong_1 As Decimal = As1
                Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
                Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
                Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

                Dim M_dam_2 As Decimal = L - 2 * cover
                Dim N_dam_2 As Decimal = As22
                Dim ChiSoDamTren_2 As Decimal = M_dam_2
                Dim so_luong_2 As Decimal = As2
                Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
                Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
                Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

                Dim M_dam_3 As Decimal = L - 2 * cover
                Dim N_dam_3 As Decimal = H - 2 * cover
                Dim F_dam_3 As Decimal = As33
                Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
                Dim so_luong_3 As Decimal = As3
                Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
                Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
                Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

                If As3 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 270, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

                End If

                Dim M_dam_4 As Decimal = L - 2 * cover
                Dim N_dam_4 As Decimal = As44
                Dim ChiSoDamTren_4 As Decimal = M_dam_4
                Dim so_luong_4 As Decimal = As4
                Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
                Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
                Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

                If As4 = 0 Then

                Else
                    ' Mark 4 is placed at row offset -360 in this layout.
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

                End If

                Dim M_dam_5 As Decimal = H - 2 * cover
                Dim N_dam_5 As Decimal = B - 2 * cover
                Dim B2_5 As Decimal = As5
                Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
                Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
                Dim so_luong_5 As Decimal = h2_5 * SoLuong
                Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
                Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
                Dim R_5 As Decimal
                If B2_5 = 6 Then
                    R_5 = 50
                Else
                    If B2_5 = 8 Then
                        R_5 = 50
                    Else
                        R_5 = 100
                    End If
                End If

                Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 180, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)

                Dim M_dam_6 As Decimal = L - 2 * cover
                Dim N_dam_6 As Decimal = As66
                Dim ChiSoDamTren_6 As Decimal = M_dam_6
                Dim so_luong_66 As Decimal = As6
                Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
                Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
                Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

                ' As6 is 0 in this branch, so neither mark 5 nor mark 6 is drawn here.
                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

                End If

                Dim R_7 As Decimal = B - 2 * cover
                Dim N_dam_7 As Decimal = As7
                Dim L_7 As Decimal = R_7 + 100
                Dim So_7 As Decimal = Math.Round(L / As77, 0)
                Dim so_luong_7 As Decimal = So_7 * SoLuong
                Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
                Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 450, 6, R_7, 50, N_dam_7, So_7, SoLuong)

                End If


            Else


                ' For tong = 2 with middle bars, five row lines (y = 0 to -360) end at a bottom
                ' line of -450.
                For i As Decimal = 0 To 4
                    Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                    Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Next

                Dim i2 As Decimal = 5
                Call mdl_ve.Addline1(-150, Convert.ToInt32(-90 * i2), 1740, Convert.ToInt32(-90 * i2), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

                Dim heso As Decimal = 0.00000616537558266997D
                Dim M_dam_1 As Decimal = L - 2 * cover
                Dim N_dam_1 As Decimal = H - 2 * cover
                Dim F_dam_1 As Decimal = As11
                Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
                Dim so_luong_1 As Decimal = As1
                Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
                Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
                Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

                Dim M_dam_2 As Decimal = L - 2 * cover
                Dim N_dam_2 As Decimal = As22
                Dim ChiSoDamTren_2 As Decimal = M_dam_2
                Dim so_luong_2 As Decimal = As2
                Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
                Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
                Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

                Dim M_dam_3 As Decimal = L - 2 * cover
                Dim N_dam_3 As Decimal = H - 2 * cover
                Dim F_dam_3 As Decimal = As33
                Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
                Dim so_luong_3 As Decimal = As3
                Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
                Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
                Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

                If As3 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 270, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

                End If

                Dim M_dam_4 As Decimal = L - 2 * cover
                Dim N_dam_4 As Decimal = As44
                Dim ChiSoDamTren_4 As Decimal = M_dam_4
                Dim so_luong_4 As Decimal = As4
                Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
                Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
                Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

                If As4 = 0 Then

                Else
                    ' Mark 4 is placed at -270 here, alongside mark 3.
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

                End If

                Dim M_dam_5 As Decimal = H - 2 * cover
                Dim N_dam_5 As Decimal = B - 2 * cover
                Dim B2_5 As Decimal = As5
                Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
                Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
                Dim so_luong_5 As Decimal = h2_5 * SoLuong
                Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
                Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
                Dim R_5 As Decimal
                If B2_5 = 6 Then
                    R_5 = 50
                Else
                    If B2_5 = 8 Then
                        R_5 = 50
                    Else
                        R_5 = 100
                    End If
                End If

                Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 180, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)

                Dim M_dam_6 As Decimal = L - 2 * cover
                Dim N_dam_6 As Decimal = As66
                Dim ChiSoDamTren_6 As Decimal = M_dam_6
                Dim so_luong_66 As Decimal = As6
                Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
                Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
                Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

                If As6 = 0 Then

                Else
                    ' Mark 5 goes at -360 and mark 6 at -450, the last row above the bottom line.
                    Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

                End If

                Dim R_7 As Decimal = B - 2 * cover
                Dim N_dam_7 As Decimal = As7
                Dim L_7 As Decimal = R_7 + 100
                Dim So_7 As Decimal = Math.Round(L / As77, 0)
                Dim so_luong_7 As Decimal = So_7 * SoLuong
                Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
                Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

                If As6 = 0 Then

                Else
                    Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 450, 6, R_7, 50, N_dam_7, So_7, SoLuong)

                End If

            End If


        ElseIf tong = 3 Then

            ' For tong = 3 the column lines are drawn again with a fixed bottom of -540, on top of
            ' those already drawn to -(180 + sach*90).
            Call mdl_ve.Addline1(-150, 90, -150, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(0, 90, 0, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(100, 90, 100, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

            Call mdl_ve.Addline1(705, 90, 705, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(830, 90, 830, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

            Call mdl_ve.Addline1(1050, 90, 1050, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(1175, 90, 1175, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

            Call mdl_ve.Addline1(1300, 90, 1300, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(1520, 90, 1520, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Call mdl_ve.Addline1(1740, 90, 1740, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))

            ' Six row lines run from y = 0 to -450 in the two ruled columns, then a full-width
            ' bottom line at -540.
            For i As Decimal = 0 To 5
                Call mdl_ve.Addline1(0, Convert.ToInt32(-90 * i), 100, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
                Call mdl_ve.Addline1(705, Convert.ToInt32(-90 * i), 1740, Convert.ToInt32(-90 * i), "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            Next

            Call mdl_ve.Addline1(-150, -540, 1740, -540, "LA.BT", Convert.ToInt32(p1), Convert.ToInt32(p2))
            ' A second rotated name, this one with the DẦM prefix, is written lower at y = -300,
            ' in addition to the one written before the branches.
            Call mdl_ve.AddTextSXC(-60, -300, "DẦM " & ten & " " & "(SL: " & SoLuong & ")", 25, "LA.TEXT", 0.7, 90, Convert.ToInt32(p1), Convert.ToInt32(p2))

            Dim heso As Decimal = 0.00000616537558266997D
            Dim M_dam_1 As Decimal = L - 2 * cover
            Dim N_dam_1 As Decimal = H - 2 * cover
            Dim F_dam_1 As Decimal = As11
            Dim Duong_kinh_1 As Decimal = M_dam_1 + N_dam_1 * 2
            Dim so_luong_1 As Decimal = As1
            Dim dai_thep_1 As Decimal = so_luong_1 * SoLuong
            Dim Trong_luong_1 As Decimal = Duong_kinh_1 * dai_thep_1
            Dim tren_dam_1 As Decimal = Math.Round(Trong_luong_1 * heso * F_dam_1 ^ 2, 2)

            Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2, 1, N_dam_1, M_dam_1, N_dam_1, F_dam_1, so_luong_1, SoLuong)

            Dim M_dam_2 As Decimal = L - 2 * cover
            Dim N_dam_2 As Decimal = As22
            Dim ChiSoDamTren_2 As Decimal = M_dam_2
            Dim so_luong_2 As Decimal = As2
            Dim dai_thep_2 As Decimal = so_luong_2 * SoLuong
            Dim Trong_luong_2 As Decimal = ChiSoDamTren_2 * dai_thep_2
            Dim tren_dam_2 As Decimal = Math.Round(Trong_luong_2 * heso * N_dam_2 ^ 2, 2)

            Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 90, 2, ChiSoDamTren_2, N_dam_2, so_luong_2, SoLuong)

            Dim M_dam_3 As Decimal = L - 2 * cover
            Dim N_dam_3 As Decimal = H - 2 * cover
            Dim F_dam_3 As Decimal = As33
            Dim Duong_kinh_3 As Decimal = M_dam_3 + N_dam_3 * 2
            Dim so_luong_3 As Decimal = As3
            Dim dai_thep_3 As Decimal = so_luong_3 * SoLuong
            Dim Trong_luong_3 As Decimal = Duong_kinh_3 * dai_thep_3
            Dim tren_dam_3 As Decimal = Math.Round(Trong_luong_3 * heso * F_dam_3 ^ 2, 2)

            If As3 = 0 Then

            Else
                ' In this layout, mark 3 is placed at -180 and mark 4 at -270.
                Call mdl_ve.Add_TK_Type8_Ex_MD(p1, p2 - 180, 3, N_dam_3, M_dam_3, N_dam_3, F_dam_3, so_luong_3, SoLuong)

            End If

            Dim M_dam_4 As Decimal = L - 2 * cover
            Dim N_dam_4 As Decimal = As44
            Dim ChiSoDamTren_4 As Decimal = M_dam_4
            Dim so_luong_4 As Decimal = As4
            Dim dai_thep_4 As Decimal = so_luong_4 * SoLuong
            Dim Trong_luong_4 As Decimal = ChiSoDamTren_4 * dai_thep_4
            Dim tren_dam_4 As Decimal = Math.Round(Trong_luong_4 * heso * N_dam_4 ^ 2, 2)

            If As4 = 0 Then

            Else
                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 270, 4, ChiSoDamTren_4, N_dam_4, so_luong_4, SoLuong)

            End If

            Dim M_dam_5 As Decimal = H - 2 * cover
            Dim N_dam_5 As Decimal = B - 2 * cover
            Dim B2_5 As Decimal = As5
            Dim C_5 As Decimal = (M_dam_5 * 2) + (N_dam_5 * 2) + 120
            Dim h2_5 As Decimal = (Math.Round((L / ((As555 + As55) / 2)), 0)) + 1
            Dim so_luong_5 As Decimal = h2_5 * SoLuong
            Dim ChiSoDamTren_5 As Decimal = C_5 * so_luong_5
            Dim Trong_luong_5 As Decimal = Math.Round(ChiSoDamTren_5 * heso * B2_5 ^ 2, 2)
            Dim R_5 As Decimal
            If B2_5 = 6 Then
                R_5 = 50
            Else
                If B2_5 = 8 Then
                    R_5 = 50
                Else
                    R_5 = 100
                End If
            End If

            ' Mark D is passed p2 - 540, the y of this layout's bottom line.
            Call mdl_ve.Add_TK_Type13_Ex_MD(p1, p2 - 540, "D", N_dam_5, M_dam_5, R_5, B2_5, h2_5, SoLuong)


            Dim M_dam_6 As Decimal = L - 2 * cover
            Dim N_dam_6 As Decimal = As66
            Dim ChiSoDamTren_6 As Decimal = M_dam_6
            Dim so_luong_66 As Decimal = As6
            Dim dai_thep_6 As Decimal = so_luong_66 * SoLuong
            Dim Trong_luong_6 As Decimal = ChiSoDamTren_6 * dai_thep_6
            Dim tren_dam_6 As Decimal = Math.Round(Trong_luong_6 * heso * N_dam_6 ^ 2, 2)

            If As6 = 0 Then

            Else
                ' Marks 5 and 6 take -360 and -450 here, as in the tong = 2 layout with middle
                ' bars.
                Call mdl_ve.Add_TK_Type1_Ex_MD(p1, p2 - 360, 5, ChiSoDamTren_6, N_dam_6, so_luong_66, SoLuong)

            End If

            Dim R_7 As Decimal = B - 2 * cover
            Dim N_dam_7 As Decimal = As7
            Dim L_7 As Decimal = R_7 + 100
            Dim So_7 As Decimal = Math.Round(L / As77, 0)
            Dim so_luong_7 As Decimal = So_7 * SoLuong
            Dim ChiSoDamTren_7 As Decimal = L_7 * so_luong_7
            Dim tren_dam_7 As Decimal = Math.Round(ChiSoDamTren_7 * heso * N_dam_7 ^ 2, 2)

            If As6 = 0 Then

            Else
                Call mdl_ve.Add_TK_Type3_MCD(p1, p2 - 450, 6, R_7, 50, N_dam_7, So_7, SoLuong)

            End If
        Else

        End If


        ' The marker line the schedule (Button7) reads back.
        Add_Line_With_XData_MCD(0, 0, 10, 0, L, H, H1, Hs, H2, B, B1, cover, As1, As2, As3, As4, As5, As11, As22, As33, As44, As55, As555, As6, As66, As7, As77, ten, SoLuong, pt.X, pt.Y)
    End Sub


End Class
