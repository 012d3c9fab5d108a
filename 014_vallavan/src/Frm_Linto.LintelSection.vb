' Draws a cross-section of an L-shaped lintel at a picked point, then a rebar schedule table to
' its right. Draw_LinTo reads the form's text boxes into Decimal sizes and offsets every shape
' from the picked point through x and y. It labels four bar groups with bubbles numbered 1 to 4.
' The same sizes then give bar lengths and counts for table rows carrying those numbers, so the
' drawing and the table agree only while both read the same variables.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any runtime error jumps to Loi and is shown in a message box instead of reaching the caller.
    ''' This includes a division by zero when a spacing box is 0.
    ''' </summary>
    Sub Draw_LinTo()
        ' Any error after this point stops the drawing and shows its message.
        On Error GoTo Loi
        ' pt is read right after this call, so the prompt must come before any geometry built from
        ' it.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt mặt bằng móng")
        Dim c5 As Decimal = 25
        Dim c9 As String = "LOV-1"
        Dim c11 As Decimal = 1
        Dim c13 As Decimal = 1200

        ' Val gives 0 for blank or non-numeric text, so an empty box becomes a zero size or
        ' spacing. As the outline uses them, c19 and c20 are widths and c21 and c22 are heights.
        Dim c18 As Decimal = Val(txtNgamTuong.Text) ' AC 18
        Dim c19 As Decimal = Val(txtB1.Text) 'AC 19
        Dim c20 As Decimal = Val(txtB2.Text) ' AC 20
        Dim c21 As Decimal = Val(txtH1.Text) ' AC 21
        Dim c22 As Decimal = Val(txtH2.Text) ' AC 22

        Dim c16 As Decimal = Val(txtCDO.Text) ' AB 16
        Dim c23 As Decimal = Val(txtSL1.Text) ' sl thep
        Dim c24 As Decimal = Val(txtFi1.Text) ' fi thep
        Dim c25 As Decimal = Val(txtFi2.Text) ' fi thep nua
        Dim c26 As Decimal = Val(txtA2.Text) ' asT thep nua
        Dim c29 As Decimal = Val(txtFi3.Text) ' fi thep dai nau
        Dim c30 As Decimal = Val(txtA3.Text) ' as thep dai nau
        Dim c31 As Decimal = Val(txtFi4.Text) ' fi thep dai nau
        Dim c32 As Decimal = Val(txtA4.Text) ' as thep dai nau

        ''Ve mat bang dat khung mong
        Dim x As Decimal = pt.X + 0
        Dim y As Decimal = pt.Y + 0

        ' Addline1 takes coordinates relative to (x, y). The body is c19 wide and c21 tall. The
        ' ledge adds c20 to the right, with thickness c22 at the top. The two c19 edges run 100
        ' below and 150 above to reach the break symbols.
        Addline1(0, -100, 0, (c21 + 150), "LA.BT", x, y)
        Addline1(0, 0, c19, 0, "LA.BT", x, y)
        Addline1(c19, -100, c19, ((c21 - c22)), "LA.BT", x, y)
        Addline1(c19, (c21 - c22), (c19 + c20), (c21 - c22), "LA.BT", x, y)
        Addline1((c19 + c20), (c21 - c22), (c19 + c20), (c21), "LA.BT", x, y)
        Addline1(0, (c21), (c19 + c20), (c21), "LA.BT", x, y)
        Addline1(c19, c21, c19, (c21 + 150), "LA.BT", x, y)

        ' Break symbol across the c19 width, 100 below the base: a straight run with a 25 zigzag
        ' at mid-width. The next call repeats it 150 above the top.
        AddPolyline6((x - 25), (y - 100), (x + (c19 / 2)) - 25, (y - 100), (x + (c19 / 2)) - 25, (y - 100) - 25, (x + (c19 / 2)) + 25, (y - 100) + 25, (x + (c19 / 2)) + 25, (y - 100), (x + c19 + 25), (y - 100), "LA.KHAC", 0)

        AddPolyline6((x - 25), (y + 150 + c21), (x + (c19 / 2) - 25), (y + 150 + c21), (x + (c19 / 2) - 25), (y + 150 + c21) - 25, (x + (c19 / 2)) + 25, (y + 150 + c21) + 25, (x + (c19 / 2)) + 25, (y + 150 + c21), (x + c19 + 25), (y + 150 + c21), "LA.KHAC", 0)

        ' Ledge stirrup (bubble 3), kept c5 = 25 inside the outer faces.
        Addline1(2 * c5, (c21 - c5), (c19 + c20 - c5), (c21 - c5), "LA.TD", x, y)
        Addline1((c19 + c20 - c5), (c21 - c5), (c19 + c20 - c5), ((c21 - c22) + c5), "LA.TD", x, y)
        ' Bars in the ledge come from the clear span c20 - 80 and the spacing c32. For example,
        ' c20 = 200 and c32 = 150 give Round(1.8) = 2 bars, 120 apart. Decimal Math.Round sends
        ' halves to the even number, so 2.5 becomes 2.
        Dim a1 As Decimal = Math.Round((c20 - 80) / c32 + 1, 0)
        ' With one bar there is no gap, so as37 is 0 rather than a division by a1 - 1 = 0.
        Dim as37 As Decimal = If(a1 = 1, 0D, (c20 - 80) / (a1 - 1))
        Dim as39 As Decimal = (c20 - 80)
        Hacth_Array2(40 + c19, c21 - 42, 11, "LA.TC", "LA.TC", a1, 0, as39, 0, x, y)
        '-------------------------------------------------------------------------------------------------------
        AddLeader3((x + c5), (y + c21 - c22 + c5), (x - 250), (y + c21 - c22 + c5), (x - 250), (y + c21 - c22 + c5), "LA.DIM")
        AddCircle((x - 250 - 50), (y + c21 - c22 + c5), 50, "LA.DIM")
        Addtext(x - 250, y + c21 - c22 + c5 + 15, 62, "%%C" & c25 & "a" & c26, "LA.TEXT", 0.7)
        Addtext(x - 250 - 60, y + c21 - c22 + c5 - 25, 62, "2", "LA.TEXT", 0.7)
        '----------------------------------------------------------------------------------------------------------

        AddLeader3((x + 40 + c19 + as37), (y + c21 - 42), (x + 300 + c19), (y + c21 - 42 + 112), (x + c19 + 100), (y + c21 - 42 + 112), "LA.DIM")

        AddLeader3((x + 40 + c19 + (2 * as37)), (y + c21 - 42), (x + 300 + c19), (y + c21 - 42 + 112), (x + c19 + 100), (y + c21 - 42 + 112), "LA.DIM")

        AddCircle((x + c19 + 50), (y + c21 + 50 + 20), 50, "LA.DIM")
        Addtext(x + c19 + 100, y + c21 + 50 + 20 + 15, 62, "%%C" & c31 & "a" & c32, "LA.TEXT", 0.7)
        Addtext(x + c19 + 40, y + c21 + 50 + 20 - 25, 62, "4", "LA.TEXT", 0.7)
        '-----------------------------------------------------------------------------------------------

        AddLeader3((x + c19 + c20 - 90), (y + c21 - 25), (x + c19 + c20 - 90), (y + c21 + 50 + 20), (x + c19 + c20 + 200 - 40), (y + c21 + 50 + 20), "LA.DIM")

        AddCircle((x + c19 + c20 + 160 + 50), (y + c21 + 50 + 20), 50, "LA.DIM")
        Addtext(x + c19 + c20 - 90, y + c21 + 50 + 20 + 15, 62, "%%C" & c29 & "a" & c30, "LA.TEXT", 0.7)
        Addtext(x + c19 + c20 + 160 + 35, y + c21 + 50 + 20 - 25, 62, "3", "LA.TEXT", 0.7)
        '-----------------------------------------------------------------------------
        '------------Thep chu nhat
        If c23 = 4 Or c23 = 6 Or c23 = 8 Then
            ' Bars sit 42 from each face, so the spread is the size less 84; for example, c19 =
            ' 200 puts the columns 116 apart.
            Dim a21 As Integer = (c19 - 84)
            Dim a22 As Integer = -(c21 - 84)
            Hacth_Array2(0 + 42, (c21 - 42), 11, "LA.TC", "LA.TC", (c23 / 2), 2, a21, a22, x, y)
            Dim as38a As Double = c5
            Dim as38b As Double = c5 * 2
            Dim as39a As Double = c5
            Dim as39b As Double = c21 - (c5 * 2)

            Dim as40a As Double = c5 * 2
            Dim as40b As Double = c21 - c5

            Dim as42a As Double = c19 - (c5 * 2)
            Dim as42b As Double = c21 - c5

            Dim as45a As Double = c19 - c5
            Dim as45b As Double = c21 - (c5 * 2)
            Dim as47a As Double = c19 - c5
            Dim as47b As Double = c5 * 2
            Dim as48a As Double = c19 - (c5 * 2)
            Dim as48b As Double = c5
            Dim as50a As Double = c5 * 2
            Dim as50b As Double = c5

            ' Eight points trace a rectangle inset c5 with each corner cut back by c5. In the last
            ' argument c5 cancels, leaving -1.4142 / 3.4142, about -0.414, for any c5.
            AddPolylinedai(x + as38a, y + as38b, x + as39a, y + as39b, x + as40a, y + as40b, x + as42a, y + as42b,
            x + as45a, y + as45b, x + as47a, y + as47b,
            x + as48a, y + as48b, x + as50a, y + as50b, "LA.TD", 0, -(c5 / 3.4142) / (c5 / 1.4142))

            ' Crossing diagonals between opposite corner bars.
            Addline1(0 + 42, (0 + 42), c19 - 42, (c21 - 42), "LA.KHAC", x, y)
            Addline1(0 + 42, (c21 - 42), c19 - 42, (0 + 42), "LA.KHAC", x, y)

            ' The bubble 1 label joins count, diameter sign and diameter, for example "4%%C16".
            AddLeader3(x + c19 / 2, (y + (c21) / 2), (x + c19 + 80), (y), (x + c19 + 80 + 170), (y), "LA.DIM")
            AddCircle(x + c19 + 80 + 170 + 50, (y), 50, "LA.DIM")
            Addtext(x + c19 + 80, y + 15, 62, c23 & "%%C" & c24, "LA.TEXT", 0.7)
            Addtext(x + c19 + 80 + 170 + 45, (y - 25), 62, "1", "LA.TEXT", 0.7)
        ElseIf c23 = 2 Then
            Dim a12 As Integer = (c21 - 84)
            ' Two bars at x = c19 / 2, separated vertically by c21 - 84.
            Hacth_Array2(c19 / 2, (c21 - 42), 11, "LA.TC", "LA.TC", 0, c23, 0, -a12, x, y)
            ' Lines run from the top and bottom bar to the leader start at (c19 + 80, 0).
            Addline1(c19 / 2, c21 - 42, c19 + 80, 0, "LA.KHAC", x, y)
            Addline1(c19 / 2, 0 + 42, c19 + 80, 0, "LA.KHAC", x, y)
            AddLeader3((x + c19 + 80), y, (x + c19 + 80), (y), (x + c19 + 80 + 170), (y), "LA.DIM")
            AddCircle((x + c19 + 80 + 170 + 50), (y), 50, "LA.DIM")
            Addtext(x + c19 + 80, y + 15, 62, c23 & "%%C" & c24, "LA.TEXT", 0.7)
            Addtext((x + c19 + 80 + 170 + 45), (y - 25), 62, "1", "LA.TEXT", 0.7)
        ElseIf c23 = 3 Then
            Dim a25 As Integer = (c19 - 84)
            Hacth_Array2(0 + 42, (c21 - 42), 11, "LA.TC", "LA.TC", c23, 0, a25, 0, x, y)
            Addline1(0 + 42, (c21 - 42), c19 + 80, 0, "LA.KHAC", x, y)
            Addline1((c19 - 42), (c21 - 42), c19 + 80, 0, "LA.KHAC", x, y)
            AddLeader3((x + c19 + 80), (y), (x + c19 + 80), (y), (x + c19 + 80 + 170), (y), "LA.DIM")
            AddCircle((x + c19 + 80 + 170 + 50), (y), 50, "LA.DIM")
            Addtext(x + c19 + 80, y + 15, 62, c23 & "%%C" & c24, "LA.TEXT", 0.7)
            Addtext((x + c19 + 80 + 170 + 45), (y - 25), 62, "1", "LA.TEXT", 0.7)
            ' For three bars, VeDaiMOC draws the stirrup along the top face instead of the closed
            ' polyline used for 4, 6 or 8.
            VeDaiMOC(0, c21, c19, c21, "LA.TD", 2, 25, x, y)

            Addline1(c5, (c21 - c5 - 50), c5 + 50, (c21 - c5 - 50), "LA.KHAC", x, y)
            Addline1(c5 + 50, (c21 - c5), c5 + 50, (c21 - c5 - 50), "LA.KHAC", x, y)
        End If
        ''----------------------------------------------------------------------------
        '---Kich thuoc tong the day chau
        Addline((x + (c19 / 2)), (y - 160), (x + (c19 / 2)), (y + 50 + c21 + 160), "LA.TRUC")
        ' Right-side chain: first the ledge thickness c22, then c21 - c22. The third call places
        ' the full height c21 farther out. All three use pt.Y for the last coordinate.
        AddDim((x + c19 + c20 + 120), (y + c21), (x + c19 + c20 + 120), (y + c21 - c22), (x + c19 + c20 + 220), pt.Y, 90)
        AddDim((x + c19 + c20 + 120), (y + c21 - c22), (x + c19 + c20 + 120), (y), (x + c19 + c20 + 220), pt.Y, 90)
        AddDim((x + c19 + c20 + 120), (y + c21), (x + c19 + c20 + 120), (y), (x + c19 + c20 + 120 + 200 + 50), pt.Y, 90)
        ' Bottom chain 170 below the base: two halves of c19, then c20. The next two calls add c19
        ' / 2 and c19 / 2 + c20 one row lower.
        AddDim(x + 0, (y + 0 - 150 - 20), (x + 0 + (c19 / 2)), (y + 0 - 150 - 20), x + 0, (y + 0 - 150 - 20 - 100), 0)
        AddDim((x + 0 + (c19 / 2)), (y + 0 - 150 - 20), (x + 0 + c19), (y + 0 - 150 - 20), x + 0, (y + 0 - 150 - 20 - 100), 0)
        AddDim((x + 0 + c19), (y + 0 - 150 - 20), (x + 0 + c19 + c20), (y + 0 - 150 - 20), x + 0, (y + 0 - 150 - 20 - 100), 0)

        AddDim(x + 0, (y + 0 - 150 - 20), (x + 0 + (c19 / 2)), (y + 0 - 150 - 20), x + 0, (y + 0 - 150 - 20 - 100 - 150), 0)
        AddDim(x + 0 + (c19 / 2), (y + 0 - 150 - 20), (x + 0 + c19 + c20), (y + 0 - 150 - 20), x + 0, (y + 0 - 150 - 20 - 100 - 150), 0)

        ' KhoiTao is called with a block name just before each Insert_Blog of that name.
        KhoiTao("TY")
        Insert_Blog(New Point3d((x + (c19 / 2)), (y - 150 - 20 - 100 - 150), 0), "TY") ' CD mặt đất
        KhoiTao("CAODO")
        Insert_Blog(New Point3d((x + c19 + c20 + 120 + 200), (y + 0 + c21), 0), "CAODO") ' cao do cot
        ' Elevation text: c16 with a plus sign beside the level block at the section top.
        Addtext(x + c19 + c20 + 120 + 200 + 100, (y + c21 + 50), 62, "+" & c16, "LA.TEXT", 0.7)
        Addtext(x + 200, (y - 760 + 40), 62, "%%uMẶT CẮT 1-1", "LA.TEXT", 0.7)

        ' The table origin sits 1500 right of the ledge edge, and every table line and row is
        ' relative to (x1, y1).
        Dim x1 As Decimal = x + c19 + c20 + (1000 + 500)
        Dim y1 As Decimal = y

        ' The heading name goes to NewProject with the template path before Insert_Block1 inserts
        ' that same name.
        NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        Insert_Block1((-150), (440), "TIEUDE.BTKD", x1, y1)
        Addline1((-150), (90), (-150), (-270), "LA.BT", x1, y1)
        Addline1((0), (90), (0), (-270), "LA.BT", x1, y1)
        Addline1((100), (90), (100), (-270), "LA.BT", x1, y1)
        Addline1((705), (90), (705), (-270), "LA.BT", x1, y1)
        Addline1((830), (90), (830), (-270), "LA.BT", x1, y1)
        Addline1((1050), (90), (1050), (-270), "LA.BT", x1, y1)
        Addline1((1175), (90), (1175), (-270), "LA.BT", x1, y1)
        Addline1((1300), (90), (1300), (-270), "LA.BT", x1, y1)
        Addline1((1520), (90), (1520), (-270), "LA.BT", x1, y1)
        Addline1((1740), (90), (1740), (-270), "LA.BT", x1, y1)

        Dim b1 As Decimal = 4
        ' With b1 = 4, the loop draws row lines at 0, -90 and -180 in two column spans. The next
        ' line closes the table at -270 across its full width.
        For i As Decimal = 0 To b1 - 2
            Addline1((0), 0 + (-90 * i), (100), 0 + (-90 * i), "LA.BT", x1 + 0, y1 + 0)
            Addline1((705), 0 + (-90 * i), (1740), 0 + (-90 * i), "LA.BT", x1 + 0, y1 + 0)
        Next

        Addline1((-150), 0 + (-90 * (b1 - 1)), (1740), 0 + (-90 * (b1 - 1)), "LA.BT", x1 + 0, y1 + 0)

        AddTextok((-60), (-70), "LANH TÔ " & c9, 25, "LA.TEXT", 0.7, 90, x1 + 0, y1 + 0)
        '--------------------------------------------
        'Tinh toan
        '---- Thep chu nhat

        Dim a5 As Decimal = 1
        ' Each group's weight is length × count × heSoTL × diameter², rounded to 2 places.
        Dim heSoTL As Decimal = 0.00000616537558266997D
        ' Main bar length is the fixed 1200, plus two embedments c18, minus 50; c18 = 200 gives
        ' 1550. The c26 stirrups are also counted over this length.
        Dim DBC37 As Decimal = c13 + 2 * c18 - 50
        Dim t25 As Decimal = c24
        Dim Q37 As Decimal = DBC37
        Dim W37 As Decimal = c23
        Dim T37 As Decimal = W37 * a5
        Dim S343536 As Decimal = Q37 * T37
        Dim U37 As Decimal = Math.Round(S343536 * heSoTL * t25 ^ 2, 2)
        ' Row 1, at y1, holds the c23 main bars of diameter c24.
        Add_TK_Type1_Ex_MD(x1, y1, 1, Q37, t25, W37, a5)
        If c23 = 4 Or c23 = 6 Or c23 = 8 Then
            '--------Thep chu nhau(no dung ben trai)
            Dim DBC39 As Decimal = c21 - 2 * c5
            Dim Q39 As Decimal = c19 - 2 * c5
            Dim R39 As Decimal = 60
            Dim S39 As Decimal = c25
            ' The closed stirrup is twice the sum of its inner sides plus 120 for two 60 legs.
            ' With c21 = 300 and c19 = 200, the sides are 250 and 150, giving 800 + 120 = 920.
            Dim H39 As Decimal = (DBC39 + Q39) * 2 + 120

            ' Stirrups along DBC37 at spacing c26, plus one: 1550 / 150 = 10.33 rounds to 10,
            ' giving 11.
            Dim u39 As Decimal = Math.Round(DBC37 / c26, 0) + 1
            Dim T39 As Decimal = u39 * a5
            Dim S39r As Decimal = H39 * T39
            Dim W39 As Decimal = Math.Round(S39r * heSoTL * S39 ^ 2, 2)
            Add_TK_Type13_Ex_MD(x1, y1 - 90, 2, DBC39, Q39, R39, S39, u39, a5)
        ElseIf c23 = 2 Or c23 = 3 Then
            ' For 2 or 3 bars, the piece is a straight c19 - 2 * c5 run with two 60 legs, so its
            ' length is DBC39 + 120.
            Dim DBC39 As Decimal = c19 - 2 * c5
            Dim Q39 As Decimal = 60
            Dim R39 As Decimal = c25
            Dim S39 As Decimal = (DBC39 + 2 * Q39)
            Dim u39 As Decimal = Math.Round(DBC37 / c26, 0) + 1
            Dim T39 As Decimal = u39 * a5
            Dim V39 As Decimal = S39 * T39
            Dim W39 As Decimal = Math.Round(V39 * heSoTL * R39 ^ 2, 2)
            Add_TK_Type3333_Ex(x1, y1 - 90, 2, DBC39, Q39, R39, u39, a5)
        End If
        '--------Thep chu nhat Ben phai
        '--Thep ngan L15
        Dim DBC47 As Decimal = c19 + c20 - 2 * c5
        Dim Q47 As Decimal = c22 - c5
        Dim R47 As Decimal = c29
        Dim S47 As Decimal = DBC47 + Q47

        ' Count over c13 - 50 = 1150 at spacing c30, plus one: c30 = 200 gives Round(5.75) = 6, so
        ' 7.
        Dim T47 As Decimal = Math.Round((c13 - 50) / c30, 0) + 1

        Dim U47 As Decimal = T47 * a5

        Dim V47 As Decimal = S47 * U47
        Dim W47 As Decimal = Math.Round(V47 * heSoTL * R47 ^ 2, 2)

        Add_TK_Type5_Ex_MD(x1, y1 - 90 - 90, 3, Q47, DBC47, R47, T47, a5)
        '----- Thep dai nhau cotngan L16
        Dim o54 As Decimal = c13 - 50
        Dim p54 As Decimal = c31
        Dim n54 As Decimal = o54
        Dim q54 As Decimal = Math.Round(c20 / c32, 0) + 1
        Dim r54 As Decimal = q54 * a5

        Dim s54 As Decimal = n54 * r54
        Dim t54 As Decimal = Math.Round(s54 * heSoTL * p54 ^ 2, 2)

        Add_TK_Type1_Ex_MD(x1, y1 - 90 - 90 - 90, 4, n54, p54, q54, a5)
        ' Leaving here keeps a successful run from falling into the Loi handler.
        Exit Sub
Loi:
        MsgBox(Err.Description)
    End Sub
End Class
