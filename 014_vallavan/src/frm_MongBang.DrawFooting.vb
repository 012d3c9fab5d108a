' Draws a strip footing from the form's inputs. It copies the form values into class or module
' members and asks for an insertion point. From that point it draws a dimensioned cross section
' with its bars, a steel schedule 1000 to the right of the section, and an elevation along the
' length to its left, built from the rows of Liv_MB. Every coordinate is an offset from pt.X and
' pt.Y, so the three drawings keep a fixed relation to each other. The three check boxes
' cb_3_Lop2, cb_4_Lop2 and cbThepBoSung decide which optional bars are drawn, how many schedule
' rows there are and which mark numbers 5 to 8 are given out. These choices are repeated as
' matching eight-branch If chains in several places, so those chains must be changed together.
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Convert
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD
Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: the list check and the field reads happen while the form is
    ''' still shown, the form is hidden before the point pick, and every later coordinate depends on
    ''' the values read here and on pt.
    ''' </summary>
    Private Sub btnVe_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVe.Click

        ' Called with the form itself before the list check, so it runs even when the method stops
        ' because Liv_MB has no rows.
        SaveAllSettings("sxCAD\mong_bang", Me)
        '--Phần vẽ chi tiết móng băng
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Create_Dim_Style_Sub()
        '--Lấy giá trị của chiều dài móng
        If Liv_MB.Items.Count > 0 Then
            ' Lm comes from column 2 of the last Liv_MB row, parsed with Double.Parse under the
            ' current culture. The loop further down uses the same column of each row as that
            ' row's horizontal offset in the elevation. The Count check has to come first, since
            ' an empty list would make the index -1.
            Lm = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text)
            txtL.Text = Lm
        Else
            ' Returning here leaves the form shown and nothing drawn; this is the only Exit Sub in
            ' the method.
            MsgBox("Chưa có thông tin chiều dài móng!", MsgBoxStyle.OkOnly, "Thông báo")
            Exit Sub
        End If

        '--Lấy giá trị của chiều rộng móng
        Bm = Me.txtB.Text
        B1 = Me.txtB1.Text
        H1 = Me.txtH1.Text
        H2 = Me.txtH2.Text
        HD = Me.txtHD.Text
        BD = Me.txtBD.Text
        CDM = Me.txtCDM.Text
        ' Extra offset that pushes each overall dimension 150 beyond the row of part dimensions.
        ' For example, the vertical part dimensions have their line at x = -400 and the overall
        ' one at -550.
        Dim khaculaHD As Decimal = 150
        '--Lấy thông tin cốt thép chịu lực
        TenCauKien = Me.txtTenCauKien.Text
        ' In the drawing and in the schedule, each Fi_ value is printed as a diameter and each A_
        ' value as the spacing after 'a'. The SL_ values are used as bar counts.
        SoLuong = Me.txtSoLuong.Text
        Fi_1 = Me.txtFi_1.Text 'Theo phương ngang
        A_1 = Me.txtA_1.Text
        Fi_2 = Me.txtFi_2.Text 'Theo phương dọc
        A_2 = Me.txtA_2.Text
        SL_3_1 = Me.txtSL_3_1.Text
        Fi_3_1 = Me.txtFi_3_1.Text
        SL_3_2 = Me.txtSL_3_2.Text
        Fi_3_2 = Me.txtFi_3_2.Text
        SL_4_1 = Me.txtSL_4_1.Text
        Fi_4_1 = Me.txtFi_4_1.Text
        SL_4_2 = Me.txtSL_4_2.Text
        Fi_4_2 = Me.txtFi_4_2.Text
        Fi_5 = Me.txtFi_5.Text
        A_5 = Me.txtA_5.Text
        SL_6 = Me.txtSL_6.Text
        Fi_6 = Me.txtFi_6.Text


        Fi_7 = Me.txtFi_7.Text
        A_7 = Me.txtA_7.Text
        ' The form is hidden, not closed, before the point pick so the drawing can be reached; it
        ' is closed only at the end of the method.
        Me.Hide()
        ' From here on, a statement that raises a runtime error is skipped and execution continues
        ' with the next one. A failed step leaves its piece out instead of stopping the command,
        ' and a failed assignment leaves the variable at its previous value.
        On Error Resume Next
        ' Everything below is drawn as offsets from pt.X and pt.Y, with the cross section's x = 0,
        ' y = 0 at that point.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt móng"})

        ' dtp sets the depth of the hatched band below y = 0 and how far that band and its
        ' dimensions reach past each side. khaculo extends the dashed axes 150 below that band.
        Dim dtp As Integer = 100
        Const khaculo As Integer = 150
        ' The six points run from (0,0) out to (-dtp,0), down to (-dtp,-dtp), across to
        ' (Bm+dtp,-dtp), up to (Bm+dtp,0) and back to (Bm,0). This forms a U under the section,
        ' and HacthPL4 fills the same rectangle.
        AddPolyline6(pt.X + 0, pt.Y + 0, pt.X - dtp, pt.Y + 0, pt.X - dtp, pt.Y - dtp, pt.X + Bm + dtp, pt.Y - dtp, pt.X + Bm + dtp, pt.Y + 0, pt.X + Bm, pt.Y + 0, "LA.KHAC", 0)
        HacthPL4(pt.X - dtp, pt.Y, pt.X + Bm + dtp, pt.Y, pt.X + Bm + dtp, pt.Y - dtp, pt.X - dtp, pt.Y - dtp)
        'VẼ bê tông lót đá
        VeDoanThang(Bm, 0, 0, 0, "LA.BT", pt.X, pt.Y)
        'Vẽ dầm móng 1
        VeDoanThang(0, 0, 0, h1, "LA.BT", pt.X, pt.Y)
        ' The outline is made of separate segments: verticals at x = 0 and x = Bm from 0 to h1,
        ' then slopes from height h1 to h1 + h2 that end on the faces x = Bm - B1 ± BD/2. Example:
        ' Bm = 1200, B1 = 600, BD = 300 puts the faces at 450 and 750.
        VeDoanThang(Bm, 0, Bm, h1, "LA.BT", pt.X, pt.Y)
        VeDoanThang(0, h1, Bm - B1 - BD / 2, h1 + h2, "LA.BT", pt.X, pt.Y)
        VeDoanThang(Bm, h1, Bm - B1 + BD / 2, h1 + h2, "LA.BT", pt.X, pt.Y)
        'Vẽ phần cổ cột
        VeDoanThang(Bm - B1 - BD / 2, h1 + h2, Bm - B1 - BD / 2, HD, "LA.BT", pt.X, pt.Y)
        VeDoanThang(Bm - B1 + BD / 2, h1 + h2, Bm - B1 + BD / 2, HD, "LA.BT", pt.X, pt.Y)
        VeDoanThang(Bm - B1 - BD / 2, HD, Bm - B1 + BD / 2, HD, "LA.BT", pt.X, pt.Y)
        ' Dashed axis through x = Bm - B1, from -dtp - khaculo = -250 up to HD + 650, passing
        ' through the middle of the upright part.
        VeDoanThang(Bm - B1, -dtp - khaculo, Bm - B1, HD + khaculo + 500, "LA.DUT", pt.X, pt.Y)
        ' Bottom transverse bar, straight at y = 30 and 30 in from each side, with both ends
        ' turned up to y = 60 at x = 70 and x = Bm - 70.
        Polyline4_BT(pt.X + 70, pt.Y + 60, pt.X + 30, pt.Y + 30, pt.X + Bm - 30, pt.Y + 30, pt.X + Bm - 70, pt.Y + 60, "LA.TC", 0)
        ' Number of bar circles left of the upright part, at 200 spacing from x = 80. The Integer
        ' assignment rounds to the nearest whole number, with halves going to even. Example: Bm =
        ' 1200, B1 = 600, BD = 300 gives (1200 - 80 - 600 - 150)/200 + 1 = 2.85, so 3 circles at
        ' 80, 280 and 480.
        Dim n As Integer = (Bm - 80 - B1 - BD / 2) / 200 + 1
        ' Each bar group is drawn twice, with VeDuongTron_Hacth_Array and with VeDuongTron_Array,
        ' using the same centre, radius, count and step. Every bar row in this method uses that
        ' pair.
        VeDuongTron_Hacth_Array(pt.X + 80, pt.Y + 45, 15, "LA.TC", 0, 0, n, 200)
        VeDuongTron_Array(pt.X + 80, pt.Y + 45, 15, "LA.TC", 0, 0, n, 200)
        ' The second group starts at the right face, x = Bm - B1 + BD/2, and uses the width to its
        ' right minus 80. Example: B1 = 600, BD = 300 gives (600 - 150 - 80)/200 + 1 = 2.85,
        ' rounded to 3.
        Dim m As Integer = (B1 - BD / 2 - 80) / 200 + 1
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 + BD / 2, pt.Y + 45, 15, "LA.TC", 0, 0, m, 200)
        VeDuongTron_Array(pt.X + Bm - B1 + BD / 2, pt.Y + 45, 15, "LA.TC", 0, 0, m, 200)
        ' Two leaders start on the circles at x = 80 and x = 280 and share one bend and end point,
        ' so a single label serves both. In the text, %%c is the AutoCAD code for the diameter
        ' sign; Fi_2 = 12 and A_2 = 200 print as the sign followed by 12a200.
        AddLeader3(pt.X + 80, pt.Y + 45, pt.X + 80, pt.Y - 220, pt.X + 460, pt.Y - 220, "LA.DIM")
        AddLeader3(pt.X + 280, pt.Y + 45, pt.X + 80, pt.Y - 220, pt.X + 460, pt.Y - 220, "LA.DIM")
        Addtext(pt.X + 147, pt.Y - 207, 70, "%%c" & Fi_2 & "a" & A_2, "LA.TEXT", 0.7)
        Addtext(pt.X + 519, pt.Y - 258, 70, "2", "LA.TEXT", 0.7)
        AddCircle(pt.X + 530, pt.Y - 220, 70, "LA.KHAC")
        ' Mark 1 is built like mark 2, a text inside a radius-70 circle. Its leader starts on the
        ' transverse bar at x = Bm - 130 and runs left.
        AddLeader3(pt.X + Bm - 130, pt.Y + 30, pt.X + Bm - 130, pt.Y - 220, pt.X + Bm - 130 - 315, pt.Y - 220, "LA.DIM")
        Addtext(pt.X + Bm - 425, pt.Y - 220 + 15, 70, "%%c" & Fi_1 & "a" & A_1, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - 522, pt.Y - 220 - 43, 70, "1", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - 515, pt.Y - 220, 70, "LA.KHAC")
        'Add cốt thép đai
        Dim b As Double = 30
        ' Eight corner points of the stirrup inside the upright faces. The sides lie b in from x =
        ' Bm - B1 ± BD/2, the bottom lies b above 0 and the top b below HD, and each corner is cut
        ' back to 2b. The points go up the left side, across the top, down the right side and back
        ' along the bottom. Example with faces 450/750 and HD = 700: x from 480 to 720 and y from
        ' 30 to 670, with cuts at 510/690 and 60/640.
        Dim x1 As Double = Bm - B1 - BD / 2 + b
        Dim y1 As Double = 2 * b
        Dim x2 As Double = Bm - B1 - BD / 2 + b
        Dim y2 As Double = HD - 2 * b
        Dim x3 As Double = Bm - B1 - BD / 2 + 2 * b
        Dim y3 As Double = HD - b
        Dim x4 As Double = Bm - B1 + BD / 2 - 2 * b
        Dim y4 As Double = HD - b
        Dim x5 As Double = Bm - B1 + BD / 2 - b
        Dim y5 As Double = HD - 2 * b
        Dim x6 As Double = Bm - B1 + BD / 2 - b
        Dim y6 As Double = 2 * b
        Dim x7 As Double = Bm - B1 + BD / 2 - 2 * b
        Dim y7 As Double = b
        Dim x8 As Double = Bm - B1 - BD / 2 + 2 * b
        Dim y8 As Double = b
        ' The last argument simplifies to -1.4142/3.4142, about -0.414, because b cancels out. The
        ' same pattern is used for every stirrup and for the three-sided bar in the elevation.
        AddPolylinedai(pt.X + x1, pt.Y + y1, pt.X + x2, pt.Y + y2, pt.X + x3, pt.Y + y3, pt.X + x4, pt.Y + y4, pt.X + x5, pt.Y + y5, pt.X + x6, pt.Y + y6, pt.X + x7, pt.Y + y7, pt.X + x8, pt.Y + y8, "LA.TD", 2, -(b / 3.4142) / (b / 1.4142))

        '--------------------------
        'VẼ DIM
        AddDim(pt.X - 250, pt.Y - dtp, pt.X - 250, pt.Y, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y, pt.X - 250, pt.Y + h1, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y + h1, pt.X - 250, pt.Y + h1 + h2, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y + h1 + h2, pt.X - 250, pt.Y + HD, pt.X - 250 - 150, pt.Y, 90)
        AddDim(pt.X - 250, pt.Y, pt.X - 250, pt.Y + HD, pt.X - 250 - khaculaHD - 150, pt.Y, 90)
        ' Horizontal chain at y = -250: band overhang, 0 to the axis at Bm - B1, axis to Bm, Bm to
        ' Bm + dtp, then the overall 0 to Bm lowered by khaculaHD. The last dimension measures the
        ' upright width BD, 150 above HD.
        AddDim(pt.X - dtp, pt.Y - 250, pt.X, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X, pt.Y - 250, pt.X + Bm - B1, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X + Bm - B1, pt.Y - 250, pt.X + Bm, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X + Bm, pt.Y - 250, pt.X + Bm + dtp, pt.Y - 250, pt.X, pt.Y - 250 - 150, 0)
        AddDim(pt.X, pt.Y - 250, pt.X + Bm, pt.Y - 250, pt.X, pt.Y - 250 - 150 - khaculaHD, 0)
        AddDim(pt.X + Bm - B1 - BD / 2, pt.Y + HD + 150, pt.X + Bm - B1 + BD / 2, pt.Y + HD + 150, pt.X, pt.Y + HD + 150 + 150, 0)
        'VẼ CAO ĐỘ
        NewProject("CAODO", "Data\Template.dwg")
        ' NewProject with the CAODO name is called before the first CAODO insert; the later CAODO
        ' inserts in the elevation reuse the name without calling it again. The markers sit at x =
        ' Bm, at heights 0 and HD.
        Insert_Block1(Bm, 0, "CAODO", pt.X, pt.Y) : Addtext(pt.X + Bm + 107, pt.Y + 62, 70, "-" & CDM, "LA.TEXT", 0.7)
        ' Concatenation binds more loosely than subtraction, so "-" & CDM - HD means "-" & (CDM -
        ' HD). For example, CDM = 1500 and HD = 700 print -800 here and -1500 on the lower marker.
        Insert_Block1(Bm, HD, "CAODO", pt.X, pt.Y) : Addtext(pt.X + Bm + 107, pt.Y + HD + 62, 70, "-" & CDM - HD, "LA.TEXT", 0.7)
        'Vẽ cốt thép dọc 3.1
        Dim kc As Integer = ((BD - (2 * b + 50)) / (SL_3_1 - 1))
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD - b - 25, 20, "LA.TC", 0, 0, SL_3_1, kc)
        VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD - b - 25, 20, "LA.TC", 0, 0, SL_3_1, kc)
        ' The mark 3 leader starts at the first top bar (left face + 55, HD - 55). It bends up to
        ' HD + 115 just left of the face and runs 230 further left, where the count-and-diameter
        ' text sits above it.
        AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + HD - 55, pt.X + Bm - B1 - BD / 2 - 32, pt.Y + HD + 115, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD + 115, "LA.DIM")
        Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD + 115 + 15, 70, SL_3_1 & "%%c" & Fi_3_1, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + HD + 115 + 15 - 50, 70, "3", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + HD + 115, 70, "LA.KHAC")

        'Đai trong khi có 4 hoặc 5 thanh
        If (SL_3_1 = 4 Or SL_3_1 = 5) And (SL_4_1 = 4 Or SL_4_1 = 5) Then
            ' Runs when both the top and the bottom row have 4 or 5 bars. This first inner stirrup
            ' keeps the left side of the outer stirrup and moves its right side left by kc. hs1
            ' equals b, so the last argument is the same as for the outer stirrup.
            Dim hs1 As Double = 30
            Dim x11 As Double = Bm - B1 - BD / 2 + b
            Dim y11 As Double = 2 * b
            Dim x22 As Double = Bm - B1 - BD / 2 + b
            Dim y22 As Double = HD - 2 * b
            Dim x33 As Double = Bm - B1 - BD / 2 + 2 * b
            Dim y33 As Double = HD - b
            Dim x44 As Double = Bm - B1 + BD / 2 - 2 * b - kc
            Dim y44 As Double = HD - b
            Dim x55 As Double = Bm - B1 + BD / 2 - b - kc
            Dim y55 As Double = HD - 2 * b
            Dim x66 As Double = Bm - B1 + BD / 2 - b - kc
            Dim y66 As Double = 2 * b
            Dim x77 As Double = Bm - B1 + BD / 2 - 2 * b - kc
            Dim y77 As Double = b
            Dim x88 As Double = Bm - B1 - BD / 2 + 2 * b
            Dim y88 As Double = b
            AddPolylinedai(pt.X + x11, pt.Y + y11, pt.X + x22, pt.Y + y22, pt.X + x33, pt.Y + y33, pt.X + x44, pt.Y + y44, pt.X + x55, pt.Y + y55, pt.X + x66, pt.Y + y66, pt.X + x77, pt.Y + y77, pt.X + x88, pt.Y + y88, "LA.TD", 2, -(hs1 / 3.4142) / (hs1 / 1.4142))

            ' The second inner stirrup mirrors the first, keeping the right side and moving the
            ' left side right by kc. Example: faces 450/750, b = 30 and kc = 63 give x from 480 to
            ' 657 for the first and from 543 to 720 for this one.
            Dim hs2 As Double = 30
            Dim x111 As Double = Bm - B1 - BD / 2 + b + kc
            Dim y111 As Double = 2 * b
            Dim x222 As Double = Bm - B1 - BD / 2 + b + kc
            Dim y222 As Double = HD - 2 * b
            Dim x333 As Double = Bm - B1 - BD / 2 + 2 * b + kc
            Dim y333 As Double = HD - b
            Dim x444 As Double = Bm - B1 + BD / 2 - 2 * b
            Dim y444 As Double = HD - b
            Dim x555 As Double = Bm - B1 + BD / 2 - b
            Dim y555 As Double = HD - 2 * b
            Dim x666 As Double = Bm - B1 + BD / 2 - b
            Dim y666 As Double = 2 * b
            Dim x777 As Double = Bm - B1 + BD / 2 - 2 * b
            Dim y777 As Double = b
            Dim x888 As Double = Bm - B1 - BD / 2 + 2 * b + kc
            Dim y888 As Double = b
            AddPolylinedai(pt.X + x111, pt.Y + y111, pt.X + x222, pt.Y + y222, pt.X + x333, pt.Y + y333, pt.X + x444, pt.Y + y444, pt.X + x555, pt.Y + y555, pt.X + x666, pt.Y + y666, pt.X + x777, pt.Y + y777, pt.X + x888, pt.Y + y888, "LA.TD", 2, -(hs2 / 3.4142) / (hs2 / 1.4142))

            ' Leader at HD - 200 from the right side of the first inner stirrup, through the right
            ' side of the outer stirrup, to 270 past the right face, where the stirrup label is
            ' written.
            AddLeader3(pt.X + Bm - B1 + BD / 2 - b - kc, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - b, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        End If

        'Đai trong khi có 6 hoặc 7 thanh
        If (SL_3_1 = 6 Or SL_3_1 = 7) And (SL_4_1 = 6 Or SL_4_1 = 7) Then
            ' The same pair of stirrups for 6 or 7 bars per row, with the shift doubled to 2 * kc.
            ' The two If blocks exclude each other, and a mixed case such as 4 top and 6 bottom
            ' draws only the outer stirrup. Example: BD = 300 with 6 bars gives kc = 38, so the
            ' first stirrup spans x = 480 to 644.
            Dim hs3 As Double = 30
            Dim x1111 As Double = Bm - B1 - BD / 2 + b
            Dim y1111 As Double = 2 * b
            Dim x2222 As Double = Bm - B1 - BD / 2 + b
            Dim y2222 As Double = HD - 2 * b
            Dim x3333 As Double = Bm - B1 - BD / 2 + 2 * b
            Dim y3333 As Double = HD - b
            Dim x4444 As Double = Bm - B1 + BD / 2 - 2 * b - 2 * kc
            Dim y4444 As Double = HD - b
            Dim x5555 As Double = Bm - B1 + BD / 2 - b - 2 * kc
            Dim y5555 As Double = HD - 2 * b
            Dim x6666 As Double = Bm - B1 + BD / 2 - b - 2 * kc
            Dim y6666 As Double = 2 * b
            Dim x7777 As Double = Bm - B1 + BD / 2 - 2 * b - 2 * kc
            Dim y7777 As Double = b
            Dim x8888 As Double = Bm - B1 - BD / 2 + 2 * b
            Dim y8888 As Double = b
            AddPolylinedai(pt.X + x1111, pt.Y + y1111, pt.X + x2222, pt.Y + y2222, pt.X + x3333, pt.Y + y3333, pt.X + x4444, pt.Y + y4444, pt.X + x5555, pt.Y + y5555, pt.X + x6666, pt.Y + y6666, pt.X + x7777, pt.Y + y7777, pt.X + x8888, pt.Y + y8888, "LA.TD", 2, -(hs3 / 3.4142) / (hs3 / 1.4142))

            Dim hs4 As Double = 30
            Dim x11111 As Double = Bm - B1 - BD / 2 + b + 2 * kc
            Dim y11111 As Double = 2 * b
            Dim x22222 As Double = Bm - B1 - BD / 2 + b + 2 * kc
            Dim y22222 As Double = HD - 2 * b
            Dim x33333 As Double = Bm - B1 - BD / 2 + 2 * b + 2 * kc
            Dim y33333 As Double = HD - b
            Dim x44444 As Double = Bm - B1 + BD / 2 - 2 * b
            Dim y44444 As Double = HD - b
            Dim x55555 As Double = Bm - B1 + BD / 2 - b
            Dim y55555 As Double = HD - 2 * b
            Dim x66666 As Double = Bm - B1 + BD / 2 - b
            Dim y66666 As Double = 2 * b
            Dim x77777 As Double = Bm - B1 + BD / 2 - 2 * b
            Dim y77777 As Double = b
            Dim x88888 As Double = Bm - B1 - BD / 2 + 2 * b + 2 * kc
            Dim y88888 As Double = b
            AddPolylinedai(pt.X + x11111, pt.Y + y11111, pt.X + x22222, pt.Y + y22222, pt.X + x33333, pt.Y + y33333, pt.X + x44444, pt.Y + y44444, pt.X + x55555, pt.Y + y55555, pt.X + x66666, pt.Y + y66666, pt.X + x77777, pt.Y + y77777, pt.X + x88888, pt.Y + y88888, "LA.TD", 2, -(hs4 / 3.4142) / (hs4 / 1.4142))

            AddLeader3(pt.X + Bm - B1 + BD / 2 - b - 2 * kc, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - b, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        End If

        'Vẽ thép dọc 4.1
        Dim db As Integer = ((BD - (2 * b + 50)) / (SL_4_1 - 1))
        VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + b + 25, 20, "LA.TC", 0, 0, SL_4_1, db)
        VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + b + 25, 20, "LA.TC", 0, 0, SL_4_1, db)
        AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + 55, pt.X + Bm - B1 - BD / 2 - 32, pt.Y + 225, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + 225, "LA.DIM")
        Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + 225 + 15, 70, SL_4_1 & "%%c" & Fi_4_1, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 - BD / 2 - 230 - 80, pt.Y + 225 + 15 - 50, 70, "4", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + 225, 70, "LA.KHAC")
        '---------------------------------------------------------
        'Đai gia cường 5
        AddLeader3(pt.X + Bm - B1 + BD / 2 - b, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 - b, pt.Y + HD - 200, pt.X + Bm - B1 + BD / 2 + 270, pt.Y + HD - 200, "LA.DIM")
        Addtext(pt.X + Bm - B1 + BD / 2, pt.Y + HD - 200 + 15, 70, "%%c" & Fi_5 & "a" & A_5, "LA.TEXT", 0.7)
        Addtext(pt.X + Bm - B1 + BD / 2 + 270 + 60, pt.Y + HD - 200 - 35, 70, "d", "LA.TEXT", 0.7)
        AddCircle(pt.X + Bm - B1 + BD / 2 + 270 + 70, pt.Y + HD - 200, 70, "LA.KHAC")
        '--------------------------------
        'Phần 3.2
        If cb_3_Lop2.Checked = True Then
            ' Second top row, drawn only when cb_3_Lop2 is checked. It uses the same spacing
            ' formula with SL_3_2 and sits 60 below the first top row, at HD - 115. Its leader
            ' goes to the right, and the checkbox chain further down decides its mark number.
            Dim kcx As Integer = ((BD - (2 * b + 50)) / (SL_3_2 - 1))
            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD - b - 25 - 60, 20, "LA.TC", 0, 0, SL_3_2, kcx)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD - b - 25 - 60, 20, "LA.TC", 0, 0, SL_3_2, kcx)
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + HD - 115, pt.X + Bm - B1 + BD / 2 + 32, pt.Y + HD + 115, pt.X + Bm - B1 + BD / 2 + 230, pt.Y + HD + 115, "LA.DIM")
            Addtext(pt.X + Bm - B1 + BD / 2 + 32, pt.Y + HD + 115 + 15, 70, SL_3_2 & "%%c" & Fi_3_2, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + BD / 2 + 230 + 70, pt.Y + HD + 115, 70, "LA.KHAC")
        End If
        'Phần 4.2
        If cb_4_Lop2.Checked = True Then
            ' Second bottom row, 60 above the first at y = 115, with its leader on the right and
            ' its mark number from the same chain.
            Dim dbx As Integer = ((BD - (2 * b + 50)) / (SL_4_2 - 1))
            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + b + 25 + 60, 20, "LA.TC", 0, 0, SL_4_2, dbx)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + b + 25 + 60, 20, "LA.TC", 0, 0, SL_4_2, dbx)
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + 115, pt.X + Bm - B1 + BD / 2 + 32, pt.Y + 225, pt.X + Bm - B1 + BD / 2 + 230, pt.Y + 225, "LA.DIM")
            Addtext(pt.X + Bm - B1 + BD / 2 + 32, pt.Y + 225 + 15, 70, SL_4_2 & "%%c" & Fi_4_2, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + BD / 2 + 230 + 70, pt.Y + 225, 70, "LA.KHAC")
        End If
        'Phần thép gia cường
        If cbThepBoSung.Checked = True Then
            ' Middle row at half height with SL_6 bars, plus a tie drawn as three segments. At
            ' each end a short slope runs from (face ± 95, HD/2 - 40) to (face ± 55, HD/2 - 20),
            ' and a straight run at HD/2 + 20 joins the two faces inset by 55.
            Dim gc As Integer = ((BD - (2 * b + 50)) / (SL_6 - 1))

            VeDuongTron_Hacth_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD / 2, 20, "LA.TC", 0, 0, SL_6, gc)
            VeDuongTron_Array(pt.X + Bm - B1 - BD / 2 + b + 25, pt.Y + HD / 2, 20, "LA.TC", 0, 0, SL_6, gc)
            VeDoanThang(Bm - B1 - BD / 2 + 95, HD / 2 - 40, Bm - B1 - BD / 2 + 55, HD / 2 - 20, "LA.TD", pt.X, pt.Y)
            VeDoanThang(Bm - B1 - BD / 2 + 55, HD / 2 + 20, Bm - B1 + BD / 2 - 55, HD / 2 + 20, "LA.TD", pt.X, pt.Y)

            VeDoanThang(Bm - B1 + BD / 2 - 95, HD / 2 - 40, Bm - B1 + BD / 2 - 55, HD / 2 - 20, "LA.TD", pt.X, pt.Y)
            ' Two leaders from the outer bars of the middle row meet on the axis 150 above mid
            ' height and share one label on the left. The tie gets its own leader, a quarter of BD
            ' right of the axis, with the Fi_7 and A_7 text on the right.
            AddLeader3(pt.X + Bm - B1 - BD / 2 + 55, pt.Y + HD / 2, pt.X + Bm - B1, pt.Y + HD / 2 + 150, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150, "LA.DIM")
            AddLeader3(pt.X + Bm - B1 + BD / 2 - 55, pt.Y + HD / 2, pt.X + Bm - B1, pt.Y + HD / 2 + 150, pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150, "LA.DIM")
            Addtext(pt.X + Bm - B1 - BD / 2 - 230, pt.Y + HD / 2 + 150 + 15, 70, SL_6 & "%%c" & Fi_6, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 - BD / 2 - 230 - 70, pt.Y + HD / 2 + 150, 70, "LA.KHAC")

            AddLeader3(pt.X + Bm - B1 + (BD / 4), pt.Y + (HD / 2) + 20, pt.X + Bm - B1 + (BD / 4), pt.Y + (HD / 2) - 50, pt.X + Bm - B1 + (BD / 2) + 270, pt.Y + (HD / 2) - 50, "LA.DIM")
            Addtext(pt.X + Bm - B1 + (BD / 2), pt.Y + (HD / 2) - 50 + 15, 70, "%%c" & Fi_7 & "a" & A_7, "LA.TEXT", 0.7)
            AddCircle(pt.X + Bm - B1 + (BD / 2) + 270 + 70, pt.Y + (HD / 2) - 50, 70, "LA.KHAC")

        End If
        ' Optional marks continue after marks 1 to 4 in a set order: second top row, second bottom
        ' row, middle row, then its tie. Example: cb_3_Lop2 and cbThepBoSung checked give 5 to the
        ' second top row, 6 to the middle row and 7 to the tie. The schedule rows below use the
        ' same numbering, so this chain and those must agree.
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
        Else
            If cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
                Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
                Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
            ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
                Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + HD + 115 + 15 - 50, 70, "5", "LA.TEXT", 0.7)
                Addtext(pt.X + Bm - B1 + BD / 2 + 230 + 60, pt.Y + 225 + 15 - 50, 70, "6", "LA.TEXT", 0.7)
            ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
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

        End If

        ' Title under the section at y = -850, with the length in metres to three places; Lm =
        ' 12345 prints L= 12.345 m. ToUnicode is applied to the name here, while the schedule
        ' label uses txtTenCauKien.Text directly.
        Addtext(pt.X, pt.Y - 850, 100, "%%uMÓNG " & ToUnicode(TenCauKien, True, False) & " (SL: " & SoLuong & ")" & "L= " & Math.Round(Lm / 1000, 3) & " m", "LA.TEXT", 0.7)
        'Vẽ móng treo
        NewProject("TY", "Data\Template.dwg")
        ' The TY block sits under the axis at x = Bm - B1, 470 below y = 0. NewProject with the TY
        ' name runs just before it, as it does before each TY insert in the loop.
        Insert_Block1(Bm - B1, -dtp - 370, "TY", pt.X, pt.Y)
        '**************************
        '--Phần ghi bảng thống kê thép
        Dim pX_Bang As Decimal = pt.X + Bm + 1000
        Dim pY_Bang As Decimal = pt.Y + HD - 220
        ' Dk_do is only ever multiplied by a total length and a squared diameter, giving a mass
        ' rounded to two decimals for the second top and bottom rows.
        Dim Dk_do As Decimal = 0.00000616537558266997D 'Hệ số khối lượng thép theo fi^2
        NewProject("TIEUDE.BTKD", "Data\Template.dwg")
        ' The header block goes at (-150, 440) from the anchor, on the same x as the leftmost grid
        ' line.
        Insert_Block1(-150, 440, "TIEUDE.BTKD", pX_Bang, pY_Bang)
        'Phần móng 1---------------------------------------

        Dim Cp_phai As Integer = txt_Phai.Text
        ' Chieurong is column 3 and CDDH_cuoi column 4 of the last row, and CCuoibang is column 4
        ' of the first row. Cachnhau_cuoi is the last row's column 3 minus its column 4. Assigning
        ' text to an Integer rounds any decimal value.
        Dim Cp_trai As Integer = txt_Trai.Text
        Dim Chieurong As Integer = Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(3).Text
        Dim CDDH_cuoi As Integer = Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(4).Text
        Dim CCuoibang As Integer = Liv_MB.Items(0).SubItems.Item(4).Text
        Dim Cachnhau_cuoi As Integer = Chieurong - CDDH_cuoi
        ' Row 1: each transverse bar is Bm - 50 long, and the count is the full length including
        ' both cantilevers divided by A_1, rounded with halves to even. Example: Lm = 10000, 500
        ' on each side and A_1 = 200 give 11000/200 = 55 bars. SoLuong is passed alongside.
        Dim TDai_1 As Decimal = (Bm - 50)
        Dim Fi_Mong_1 As Decimal = Fi_1
        Dim SL_Mong_1 As Decimal = TDai_1
        Dim S_Mong_1 As Decimal = Math.Round((Lm + Cp_phai + Cp_trai) / A_1, 0)
        Dim Tong_SL_Mong_1 As Decimal = S_Mong_1 * SoLuong
        Dim tong_khoiluong_1 As Decimal = SL_Mong_1 * Tong_SL_Mong_1
        Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang, 1, SL_Mong_1, Fi_Mong_1, S_Mong_1, SoLuong)


        'Phần 2---------------------------------------
        Dim Fi_Mong_2 As Decimal = Fi_2

        ' Bars longer than LL = 11700 get a lap of 30 bar diameters per lap, the lap count being
        ' Lm/LL rounded with halves to even. Example: Lm = 25000, Fi_2 = 12 and cantilevers of 500
        ' give 2.14 → 2 laps, so TDai_2 = 25000 - 50 + 2*30*12 + 1000 = 26670. A length of 11700
        ' or less gets no lap, and one between 11700 and 17550 gets one.
        Dim LL As Integer = 11700
        Dim S_Mong_2 As Integer
        Dim TDai_2 As Integer
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            TDai_2 = Lm - 50 + S_Mong_2 * 30 * Fi_2 + Cp_phai + Cp_trai
        Else
            TDai_2 = Lm - 50 + Cp_phai + Cp_trai
        End If

        Dim SL_Mong_2 As Decimal = TDai_2

        ' Row 2 count is the width Bm divided by A_2 and rounded; Bm = 1200 and A_2 = 200 give 6.
        Dim Tong_S_Mong_2 As Decimal = Math.Round(Bm / A_2, 0)
        Dim Tong_SL_Mong_2 As Decimal = Tong_S_Mong_2 * SoLuong
        Dim tong_khoiluong_2 As Decimal = SL_Mong_2 * Tong_SL_Mong_2
        Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 90, 2, SL_Mong_2, Fi_Mong_2, Tong_S_Mong_2, SoLuong)

        'Phần 3---------------------------------------
        Dim Fi_Mong_3_1 As Decimal = Fi_3_1
        Dim TDai_3_1 As Integer
        ' Row 3 uses the same lap rule with Fi_3_1 but adds CCuoibang and Cachnhau_cuoi instead of
        ' the cantilevers. S_Mong_2 is recomputed here and in each later row, always from Lm and
        ' LL, so its value stays the same.
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            TDai_3_1 = Lm - 50 + S_Mong_2 * 30 * Fi_3_1 + CCuoibang + Cachnhau_cuoi
        Else
            TDai_3_1 = Lm - 50 + CCuoibang + Cachnhau_cuoi
        End If

        ' Top bars are scheduled as three pieces, HD - 50 at each end plus the straight length, so
        ' the total is TDai_3_1 + 2*(HD - 50); HD = 700 adds 1300.
        Dim GT_to_mong_3_1_dai As Decimal = HD - 50
        Dim CD_to_mong_3_1_dai As Decimal = GT_to_mong_3_1_dai + TDai_3_1 + GT_to_mong_3_1_dai
        Dim SL_to_mong_3_1_dai As Decimal = SL_3_1
        Dim Tong_SL_to_mong_3_1_dai As Decimal = SL_to_mong_3_1_dai * SoLuong
        Dim khoiluong_to_mong_3_1_dai As Decimal = CD_to_mong_3_1_dai * Tong_SL_to_mong_3_1_dai
        Add_TK_Type8_Ex_MD(pX_Bang, pY_Bang - 180, 3, GT_to_mong_3_1_dai, TDai_3_1, GT_to_mong_3_1_dai, Fi_Mong_3_1, SL_to_mong_3_1_dai, SoLuong)


        '------Tính cho mong 4_1---------------------
        Dim Fi_Mong_4_1 As Decimal = Fi_4_1
        Dim TDai_4_1 As Integer
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            TDai_4_1 = Lm - 50 + S_Mong_2 * 30 * Fi_4_1 + CCuoibang + Cachnhau_cuoi
        Else
            TDai_4_1 = Lm - 50 + CCuoibang + Cachnhau_cuoi
        End If

        ' Row 4 uses the row 3 length rule with Fi_4_1 but is entered as one straight piece,
        ' without the HD - 50 end pieces, with SL_4_1 bars.
        Dim SL_Mong_4_1_3 As Decimal = TDai_4_1

        Dim Tong_S_Mong_4_1_3 As Decimal = SL_4_1
        Dim Tong_SL_Mong_4_1_3 As Decimal = Tong_S_Mong_4_1_3 * SoLuong
        Dim tong_khoiluong_4_3_1 As Decimal = SL_Mong_4_1_3 * Tong_SL_Mong_4_1_3
        Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 270, 4, SL_Mong_4_1_3, Fi_Mong_4_1, Tong_S_Mong_4_1_3, SoLuong)

        '***************PHẦN ĐAI GIA CƯỜNG 5**************************
        Dim GT_to_mong_5_dai As Decimal = BD - 50
        ' Row D: one stirrup per A_5 along Lm, without the cantilevers, with outer sizes BD - 50
        ' by HD - 50. When the section draws two inner stirrups, the width shrinks by kc or 2*kc
        ' and the count doubles to match the pair.
        Dim S_to_mong_5 As Decimal = Math.Round(Lm / A_5, 0)
        If (SL_3_1 = 4 Or SL_3_1 = 5) And (SL_4_1 = 4 Or SL_4_1 = 5) Then
            GT_to_mong_5_dai = BD - 50 - kc
            S_to_mong_5 = Math.Round(Lm / A_5, 0) * 2  'Trường hợp dùng hai đai cho móng
        End If
        If (SL_3_1 = 6 Or SL_3_1 = 7) And (SL_4_1 = 6 Or SL_4_1 = 7) Then
            GT_to_mong_5_dai = BD - 50 - 2 * kc
            S_to_mong_5 = Math.Round(Lm / A_5, 0) * 2
        End If
        Dim GT_to_mong_5_cao As Decimal = HD - 50
        Dim GT_to_mong_5_ngang As Decimal = 60
        Dim Fi_to_mong_5_ngang As Decimal = Fi_5
        ' Cut length is twice the width, twice the height and two 60 ends. Example: BD = 300 and
        ' HD = 700 give 2*250 + 2*650 + 120 = 1920. With 4 bars per row and kc = 63, the width 187
        ' gives 1794, and the count doubles.
        Dim CD_to_mong_5 As Decimal = GT_to_mong_5_dai * 2 + GT_to_mong_5_cao * 2 + GT_to_mong_5_ngang * 2

        Dim Tong_SL_to_mong_5 As Decimal = S_to_mong_5 * SoLuong
        Dim khoiluong_to_mong_5 As Decimal = CD_to_mong_5 * Tong_SL_to_mong_5
        '***********************************************************************
        'Số dòng của bảng thống kê
        Dim n_cot1 As Integer
        Dim So_dong As Integer
        ' Schedule height grows with the checked boxes: 360 and 4 rows with none checked, plus 90
        ' and one row per optional row. cbThepBoSung counts twice because it adds a longitudinal
        ' row and a tie row. The eight branches cover every combination, so n_cot1 and So_dong are
        ' always set.
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            n_cot1 = 360
            So_dong = 4
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            n_cot1 = 450
            So_dong = 5
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            n_cot1 = 450
            So_dong = 5
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            n_cot1 = 540
            So_dong = 6
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            n_cot1 = 540
            So_dong = 6
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            n_cot1 = 630
            So_dong = 7
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            n_cot1 = 630
            So_dong = 7
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            n_cot1 = 720
            So_dong = 8
        End If
        ' Row D goes at -n_cot1, after every numbered row. Example: with cb_3_Lop2 and
        ' cbThepBoSung checked, rows 5, 6 and 7 sit at -360, -450 and -540 and D at -630.
        Add_TK_Type13_Ex_MD(pX_Bang, pY_Bang - n_cot1, "D", GT_to_mong_5_dai, GT_to_mong_5_cao, GT_to_mong_5_ngang, Fi_to_mong_5_ngang, S_to_mong_5, SoLuong)

        ' Vertical grid lines at x = -150, 0, 100, 705, 830, 1050, 1175, 1300, 1520 and 1740 run
        ' from 90 down to -n_cot1, and a bottom line closes the grid at -n_cot1.
        Addline1(-150, 90, -150, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(0, 90, 0, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(100, 90, 100, -n_cot1, "LA.BT", pX_Bang, pY_Bang)

        Addline1(705, 90, 705, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(830, 90, 830, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(1050, 90, 1050, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(1175, 90, 1175, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(1300, 90, 1300, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(1520, 90, 1520, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Addline1(1740, 90, 1740, -n_cot1, "LA.BT", pX_Bang, pY_Bang)

        Addline1(-150, -n_cot1, 1740, -n_cot1, "LA.BT", pX_Bang, pY_Bang)
        Dim k As Integer
        ' Row separators at 0, -90, and so on down to -(So_dong - 1)*90 cross only the 0 to 100
        ' and 705 to 1740 columns. The -150 to 0 and 100 to 705 bands are left uncut. Example:
        ' So_dong = 4 gives lines at 0, -90, -180 and -270, above the bottom line at -360.
        For k = 0 To So_dong - 1
            Addline1(0, -k * 90, 100, -k * 90, "LA.BT", pX_Bang, pY_Bang)
            Addline1(705, -k * 90, 1740, -k * 90, "LA.BT", pX_Bang, pY_Bang)

        Next

        ' The footing name and count are written rotated 90 degrees at (-60, -210) in the uncut
        ' leftmost band, at size 25.
        AddTextSXC(-60, -210, "MÓNG " & txtTenCauKien.Text & " (SL: " & SoLuong & ")", 25, "LA.TEXT", 0.7, 90, pX_Bang, pY_Bang)

        'Phần thép dọc 3.2
        Dim Fi_Mong_3_2 As Decimal = Fi_3_2
        ' The second top row follows the row 3 length rule with Fi_3_2. These values are computed
        ' whether or not cb_3_Lop2 is checked, and they are written only by the schedule branches
        ' that include that box.
        Dim tai_3_2 As Integer
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            tai_3_2 = Lm - 50 + S_Mong_2 * 30 * Fi_3_2 + CCuoibang + Cachnhau_cuoi
        Else
            tai_3_2 = Lm - 50 + CCuoibang + Cachnhau_cuoi
        End If

        Dim loixuong_3_2 As Decimal = HD - 50
        Dim sudungloi_3_2 As Decimal = loixuong_3_2 + tai_3_2 + loixuong_3_2
        Dim S_Mong_3_2 As Decimal = SL_3_2
        Dim sl_quydinhmong3_2 As Decimal = S_Mong_3_2 * SoLuong
        Dim Khoiluong_mong3_2 As Decimal = sudungloi_3_2 * sl_quydinhmong3_2
        ' Mass is the three-piece length times the bar total, times Dk_do, times Fi_3_2 squared,
        ' rounded to two decimals.
        Dim khoiluongtong1fi2mong3_2 As Decimal = Math.Round((Khoiluong_mong3_2 * Dk_do) * (Fi_3_2 ^ 2), 2)

        '------Tính cho mong 4_2---------------------
        Dim Fi_Mong_4_2 As Decimal = Fi_4_2
        Dim TDai_4_2 As Integer
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            TDai_4_2 = Lm - 50 + S_Mong_2 * 30 * Fi_4_2 + CCuoibang + Cachnhau_cuoi
        Else
            TDai_4_2 = Lm - 50 + CCuoibang + Cachnhau_cuoi
        End If

        Dim SL_Mong_4_2 As Decimal = TDai_4_2

        Dim Tong_S_Mong_4_2 As Decimal = SL_4_2
        Dim Tong_SL_Mong_4_2 As Decimal = Tong_S_Mong_4_2 * SoLuong
        Dim tong_khoiluong4_3 As Decimal = SL_Mong_4_2 * Tong_SL_Mong_4_2
        ' The second bottom row gets the same mass rule, with its straight length and Fi_4_2.
        Dim khoiluongtong1fi2mong4_3 As Decimal = Math.Round((tong_khoiluong4_3 * Dk_do) * (Fi_4_2 ^ 2), 2)

        'Phần thép gia cường tính thép dọc
        Dim Fi_Mong_7 As Decimal = Fi_6
        ' The middle longitudinal row uses the row 3 length rule with Fi_6 and SL_6 bars and is
        ' scheduled through the Fi_Mong_7 name.
        Dim TDai_7 As Integer
        If Lm > LL Then
            S_Mong_2 = Math.Round(Lm / LL, 0)
            TDai_7 = Lm - 50 + S_Mong_2 * 30 * Fi_6 + CCuoibang + Cachnhau_cuoi
        Else
            TDai_7 = Lm - 50 + CCuoibang + Cachnhau_cuoi
        End If

        Dim SL_Mong_7 As Decimal = TDai_7

        Dim Tong_S_Mong_7 As Decimal = SL_6
        Dim Tong_SL_Mong7 As Decimal = Tong_S_Mong_7 * SoLuong
        Dim tong_khoiluong7 As Decimal = SL_Mong_7 * Tong_SL_Mong7
        'Phần thép gia cường tính đai
        Dim GT_to_mong_6_dai As Decimal = BD - 50
        Dim GT_to_mong_6_ngang As Decimal = 60
        Dim Fi_to_mong_6_ngang As Decimal = Fi_7
        Dim CD_to_mong_6 As Decimal = GT_to_mong_6_dai + GT_to_mong_6_ngang * 2
        Dim S_to_mong_6 As Decimal = Math.Round(Lm / A_7, 0)
        Dim Tong_SL_to_mong_6 As Decimal = S_to_mong_6 * SoLuong
        Dim khoiluong_to_mong_6 As Decimal = CD_to_mong_6 * Tong_SL_to_mong_6
        '***************************************************************************
        'Vẽ vào bảng thống kê mục khối lượng
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            ' Optional schedule rows are written in mark order, second top row, second bottom row,
            ' middle row, then its tie. Each comes 90 below the last, starting at -360. The
            ' all-unchecked branch writes none.
            Add_TK_Type8_Ex_MD(pX_Bang, pY_Bang - 360, 5, loixuong_3_2, tai_3_2, loixuong_3_2, Fi_Mong_3_2, S_Mong_3_2, SoLuong)
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            'Add thép 4_2
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 360, 5, TDai_4_2, Fi_Mong_4_2, Tong_S_Mong_4_2, SoLuong)
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            'Add thép 3_2
            Add_TK_Type8_Ex_MD(pX_Bang, pY_Bang - 360, 5, loixuong_3_2, tai_3_2, loixuong_3_2, Fi_Mong_3_2, S_Mong_3_2, SoLuong)
            'Add thép 4_2
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 450, 6, TDai_4_2, Fi_Mong_4_2, Tong_S_Mong_4_2, SoLuong)
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            'Add thép gia cường dọc
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 360, 5, TDai_7, Fi_Mong_7, Tong_S_Mong_7, SoLuong)
            'Add thép bổ sung
            Add_TK_Type3_Ex_MB(pX_Bang, pY_Bang - 450, 6, GT_to_mong_6_dai, GT_to_mong_6_ngang, Fi_to_mong_6_ngang, S_to_mong_6, SoLuong)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            'Add thép 3_2
            Add_TK_Type8_Ex_MD(pX_Bang, pY_Bang - 360, 5, loixuong_3_2, tai_3_2, loixuong_3_2, Fi_Mong_3_2, S_Mong_3_2, SoLuong)
            'Add thép gia cường dọc
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 450, 6, TDai_7, Fi_Mong_7, Tong_S_Mong_7, SoLuong)
            'Add thép bổ sung
            Add_TK_Type3_Ex_MB(pX_Bang, pY_Bang - 540, 7, GT_to_mong_6_dai, GT_to_mong_6_ngang, Fi_to_mong_6_ngang, S_to_mong_6, SoLuong)

        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            'Add thép 4_2
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 360, 5, TDai_4_2, Fi_Mong_4_2, Tong_S_Mong_4_2, SoLuong)
            'Add thép gia cường dọc
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 450, 6, TDai_7, Fi_Mong_7, Tong_S_Mong_7, SoLuong)
            'Add thép bổ sung
            Add_TK_Type3_Ex_MB(pX_Bang, pY_Bang - 540, 7, GT_to_mong_6_dai, GT_to_mong_6_ngang, Fi_to_mong_6_ngang, S_to_mong_6, SoLuong)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            'Add thép 3_2
            Add_TK_Type8_Ex_MD(pX_Bang, pY_Bang - 360, 5, loixuong_3_2, tai_3_2, loixuong_3_2, Fi_Mong_3_2, S_Mong_3_2, SoLuong)
            'Add thép 4_2
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 450, 6, TDai_4_2, Fi_Mong_4_2, Tong_S_Mong_4_2, SoLuong)
            'Add thép gia cường dọc
            Add_TK_Type1_Ex_MD(pX_Bang, pY_Bang - 540, 7, TDai_7, Fi_Mong_7, Tong_S_Mong_7, SoLuong)
            'Add thép bổ sung
            Add_TK_Type3_Ex_MB(pX_Bang, pY_Bang - 630, 8, GT_to_mong_6_dai, GT_to_mong_6_ngang, Fi_to_mong_6_ngang, S_to_mong_6, SoLuong)

        End If
        '********************************************

        'Vẽ mặt cắt dọc cho từng đoạn móng
        Dim ii As Integer
        ' One pass per Liv_MB row. Column 0 is the mark, 1 is CDhienco, 2 is the row's x offset, 3
        ' is CDDM and 4 is CDDH. The origin is the same on each pass and puts the right
        ' cantilever's end 2000 left of the section.
        For ii = 0 To Liv_MB.Items.Count - 1
            ' LmDai, Ccong_phai and Ccong_trai read the same sources as Lm, Cp_phai and Cp_trai,
            ' so they match them apart from Integer rounding.
            Dim LmDai As Integer = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text)
            Dim Ccong_phai As Integer = txt_Phai.Text
            Dim Ccong_trai As Integer = txt_Trai.Text
            Dim Ma_Hieu As String = Liv_MB.Items(ii).SubItems.Item(0).Text
            Dim CDhienco As Integer = Liv_MB.Items(ii).SubItems.Item(1).Text
            Dim Chieu_Rong As Integer = Liv_MB.Items(ii).SubItems.Item(2).Text
            Dim CDDM As Integer = Liv_MB.Items(ii).SubItems.Item(3).Text
            Dim CDDH As Integer = Liv_MB.Items(ii).SubItems.Item(4).Text
            Dim CCuoiMong As Integer = Chieu_Rong
            ' Cachnhau is where the span ending at this row starts: Chieu_Rong = 6000 and CDhienco
            ' = 4000 give 2000.
            Dim Cachnhau As Integer = Chieu_Rong - CDhienco
            Dim pX_BangNK As Decimal = pt.X - LmDai - Ccong_phai - 2000
            Dim pY_BangNK As Decimal = pt.Y + 0
            Dim SoNen As Integer = 500
            ' Dashed axis at this row's offset, with the same extent as the section axis, from
            ' -250 to HD + 650.
            VeDoanThang(0, -dtp - khaculo, 0, HD + khaculo + 500, "LA.DUT", pX_BangNK + CCuoiMong, pY_BangNK)


            ' When CDhienco is positive, this draws a line at height HD, measured from Cachnhau,
            ' from the previous row's column 3 minus column 4 to CDhienco - CDDH. Example: a
            ' previous row with 400/200, CDhienco = 4000, CDDH = 200 and Cachnhau = 2000 gives a
            ' line from 2200 to 5800.
            If CDhienco > 0 Then
                VeDoanThang(Liv_MB.Items(ii - 1).SubItems.Item(3).Text - Liv_MB.Items(ii - 1).SubItems.Item(4).Text, HD, CDhienco - CDDH, HD, "LA.BT", pX_BangNK + Cachnhau, pY_BangNK) 'Nối nền với bắt đầu cái khối đổ bê tông
            End If
            '--Vẽ dim cho chiều rộng của 1 móng.
            If CDhienco > 0 Then
                ' Span dimension from Cachnhau to Chieu_Rong at y = -250, then the overall 0 to
                ' LmDai lowered by khaculaHD.
                AddDim(pX_BangNK + Cachnhau, pY_BangNK - 250, pX_BangNK + Cachnhau + CDhienco, pY_BangNK - 250, pX_BangNK, pY_BangNK - 250 - 150, 0)
            End If
            AddDim(pX_BangNK, pY_BangNK - 250, pX_BangNK + LmDai, pY_BangNK - 250, pX_BangNK, pY_BangNK - 250 - 150 - khaculaHD, 0)
            VeDoanThang(-Ccong_trai, 0, LmDai + Ccong_phai, 0, "LA.BT", pX_BangNK, pY_BangNK)
            ' A row at x = 0 draws the left end: a vertical at the left cantilever from 0 to h1, a
            ' slope to (-CDDH, h1 + h2), then up to HD + SoNen. Any other row only draws its
            ' upright at CCuoiMong - CDDH from HD to HD + 500.
            If Chieu_Rong = 0 Then
                VeDoanThang(-Ccong_trai, 0, -Ccong_trai, h1, "LA.BT", pX_BangNK, pY_BangNK) 'Vẽ bê tông lót đá
                VeDoanThang(-Ccong_trai, h1, -CDDH, h2 + h1, "LA.BT", pX_BangNK, pY_BangNK) 'Vẽ bê tông lót đá
                VeDoanThang(-CDDH, h2 + h1, -CDDH, HD + SoNen, "LA.BT", pX_BangNK, pY_BangNK) 'Nối nền với bắt đầu cái khối đổ bê tông
            Else
                VeDoanThang(-CDDH, HD, -CDDH, HD + SoNen, "LA.BT", pX_BangNK + CCuoiMong, pY_BangNK) 'Nối nền với bắt đầu cái khối đổ bê tông
            End If

            ' The row whose Chieu_Rong equals LmDai draws the right end the same way, mirrored.
            ' This includes the last row, since LmDai comes from its column 2. The end vertical
            ' stands at LmDai + Ccong_phai, and the upright at LmDai + CDDM - CDDH.
            If Chieu_Rong = LmDai Then
                VeDoanThang(LmDai + Ccong_phai, 0, LmDai + Ccong_phai, h1, "LA.BT", pX_BangNK, pY_BangNK) 'Vẽ bê tông lót đá
                VeDoanThang(LmDai + Ccong_phai, h1, LmDai + (CDDM - CDDH), h2 + h1, "LA.BT", pX_BangNK, pY_BangNK) 'Vẽ bê tông lót đá
                VeDoanThang(LmDai + (CDDM - CDDH), h2 + h1, LmDai + (CDDM - CDDH), HD + SoNen, "LA.BT", pX_BangNK, pY_BangNK) 'Nối nền với bắt đầu cái khối đổ bê tông
            Else
                VeDoanThang(CDDM - CDDH, HD, CDDM - CDDH, HD + SoNen, "LA.BT", pX_BangNK + CCuoiMong, pY_BangNK) 'Nối nền với bắt đầu cái khối đổ bê tông
            End If


            ' Open line at HD + SoNen from CCuoiMong - CDDH - 50 to CCuoiMong - CDDH + CDDM + 50,
            ' with a jog 50 down and 50 up around its midpoint.
            AddPolyline6(pX_BangNK - CDDH - 50 + CCuoiMong, pY_BangNK + HD + SoNen, pX_BangNK - CDDH + CDDM / 2 - 50 + CCuoiMong, pY_BangNK + HD + SoNen, pX_BangNK - CDDH + CDDM / 2 - 50 + CCuoiMong, pY_BangNK + HD + SoNen - 50, pX_BangNK - CDDH + CDDM / 2 + 50 + CCuoiMong, pY_BangNK + HD + SoNen + 50, pX_BangNK - CDDH + CDDM / 2 + 50 + CCuoiMong, pY_BangNK + HD + SoNen, pX_BangNK - CDDH + CDDM + 50 + CCuoiMong, pY_BangNK + HD + SoNen, "LA.KHAC", 0)
            '********************************
            'Gạch đối xứng
            AddPolyline6(pX_BangNK - Ccong_trai, pY_BangNK + 0, pX_BangNK - Ccong_trai - dtp, pY_BangNK + 0, pX_BangNK - Ccong_trai - dtp, pY_BangNK - dtp, pX_BangNK + LmDai + Ccong_phai + dtp, pY_BangNK - dtp, pX_BangNK + LmDai + Ccong_phai + dtp, pY_BangNK + 0, pX_BangNK + LmDai + Ccong_phai, pY_BangNK + 0, "LA.KHAC", 0)
            ' The same U outline and hatch as under the section, spanning from -Ccong_trai - dtp
            ' to LmDai + Ccong_phai + dtp.
            HacthPL4(pX_BangNK - Ccong_trai - dtp, pY_BangNK, pX_BangNK + LmDai + Ccong_phai + dtp, pY_BangNK, pX_BangNK + LmDai + Ccong_phai + dtp, pY_BangNK - dtp, pX_BangNK - Ccong_trai - dtp, pY_BangNK - dtp)

            ' Bottom bar circles at 200 spacing, 80 in from each end. LmDai = 10000 with 500
            ' cantilevers gives 10840/200 + 1 = 55.2, so 55 circles from -420 to 10380.
            Dim Slg_Dai As Integer = (LmDai + Ccong_phai + Ccong_trai - 160) / 200 + 1

            VeDuongTron_Hacth_Array(pX_BangNK - Ccong_trai + 80, pY_BangNK + 30, 15, "LA.TC", 0, 0, Slg_Dai, 200)
            VeDuongTron_Array(pX_BangNK - Ccong_trai + 80, pY_BangNK + 30, 15, "LA.TC", 0, 0, Slg_Dai, 200)
            ' The mark 1 label is skipped on the row at x = 0, and the mark 2 label on the row at
            ' LmDai. Both are placed relative to CCuoiMong.
            If Chieu_Rong = 0 Then
            Else
                AddLeader3(pX_BangNK + CCuoiMong - Ccong_trai + 80, pY_BangNK + 30, pX_BangNK + CCuoiMong - Ccong_trai + 80, pY_BangNK - 220, pX_BangNK + CCuoiMong - Ccong_trai + 460, pY_BangNK - 220, "LA.DIM")
                AddLeader3(pX_BangNK + CCuoiMong - Ccong_trai + 280, pY_BangNK + 30, pX_BangNK + CCuoiMong - Ccong_trai + 80, pY_BangNK - 220, pX_BangNK + CCuoiMong - Ccong_trai + 460, pY_BangNK - 220, "LA.DIM")
                Addtext(pX_BangNK + CCuoiMong - Ccong_trai + 147, pY_BangNK - 207, 70, "%%c" & Fi_1 & "a" & A_1, "LA.TEXT", 0.7)
                Addtext(pX_BangNK + CCuoiMong - Ccong_trai + 519, pY_BangNK - 258, 70, "1", "LA.TEXT", 0.7)
                AddCircle(pX_BangNK + CCuoiMong - Ccong_trai + 530, pY_BangNK - 220, 70, "LA.KHAC")
            End If
            If Chieu_Rong = LmDai Then
            Else
                AddLeader3(pX_BangNK + CCuoiMong + 600, pY_BangNK + 45, pX_BangNK + CCuoiMong + 600, pY_BangNK - 220, pX_BangNK + CCuoiMong + 600 - 315, pY_BangNK - 220, "LA.DIM")
                Addtext(pX_BangNK + CCuoiMong + 600 - 295, pY_BangNK - 220 + 15, 70, "%%c" & Fi_2 & "a" & A_2, "LA.TEXT", 0.7)
                Addtext(pX_BangNK + CCuoiMong + 600 - 392, pY_BangNK - 220 - 43, 70, "2", "LA.TEXT", 0.7)
                AddCircle(pX_BangNK + CCuoiMong + 600 - 385, pY_BangNK - 220, 70, "LA.KHAC")
            End If

            ' Four stirrup lines at 50, 200, 350 and 500 past CDDM - CDDH, from y = 55 to HD - 55.
            ' The row at x = 0 uses the bare origin, which equals its CCuoiMong of 0, and the row
            ' at LmDai draws none. The next block mirrors them at -CDDH - 50 - 150*xx on each row
            ' except the one at x = 0.
            If Chieu_Rong = 0 Then
                For xx As Integer = 0 To 3
                    VeDoanThang(-CDDH + CDDM + 50 + 150 * xx, 55, -CDDH + CDDM + 50 + 150 * xx, HD - 55, "LA.TD", pX_BangNK, pY_BangNK)
                Next
            ElseIf Chieu_Rong = LmDai Then
            Else
                For xx As Integer = 0 To 3
                    VeDoanThang(-CDDH + CDDM + 50 + 150 * xx, 55, -CDDH + CDDM + 50 + 150 * xx, HD - 55, "LA.TD", pX_BangNK + CCuoiMong, pY_BangNK)
                Next
            End If

            'vẽ proje phần móng
            If Chieu_Rong = 0 Then
            Else
                For xx As Integer = 0 To 3
                    VeDoanThang(-CDDH - 50 - 150 * xx, 55, -CDDH - 50 - 150 * xx, HD - 55, "LA.TD", pX_BangNK + CCuoiMong, pY_BangNK)
                Next
            End If
            'Vẽ gạch phía bên trên móng

            If Chieu_Rong <> LmDai AndAlso CInt(Liv_MB.Items(ii + 1).SubItems.Item(1).Text) >= 1800 Then
                For xx As Integer = -1 To 1
                    VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 * xx, 55, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 * xx, HD - 55, "LA.TD", pX_BangNK + CCuoiMong, pY_BangNK)
                Next
            ElseIf Chieu_Rong = 0 Then
                For xx As Integer = -1 To 1
                    VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 * xx, 55, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 * xx, HD - 55, "LA.TD", pX_BangNK, pY_BangNK)
                Next
            End If
            ' Marks 3 and 4 are anchored 250 left of half the next row's column 1, from the top
            ' bar at HD - 55 and the bottom bar at 55. A next column 1 of 4000 puts both leaders
            ' 1750 from this row's axis.
            If Chieu_Rong <> LmDai Then
                AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250, pY_BangNK + HD - 55, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250, pY_BangNK + HD + 170, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200, pY_BangNK + HD + 170, "LA.DIM")
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200, pY_BangNK + HD + 170 + 15, 70, SL_3_1 & "%%c" & Fi_3_1, "LA.TEXT", 0.7)
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "3", "LA.TEXT", 0.7)
                AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200 - 70, pY_BangNK + HD + 170, 70, "LA.KHAC")

                AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250, pY_BangNK + 55, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250, pY_BangNK + 250, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200, pY_BangNK + 250, "LA.DIM")
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200, pY_BangNK + 250 + 15, 70, SL_4_1 & "%%c" & Fi_4_1, "LA.TEXT", 0.7)
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200 - 84, pY_BangNK + 250 - 32, 70, "4", "LA.TEXT", 0.7)
                AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 250 - 200 - 70, pY_BangNK + 250, 70, "LA.KHAC")
                ' Optional labels use the same anchor: the second top and bottom rows 250 to its
                ' right, the middle row 990 to its right. The two tie leaders start at -CDDH +
                ' 1270 and -CDDH + 1670 and share one label.
                If cb_3_Lop2.Checked = True Then
                    AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + HD - 110, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + HD + 170, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200, pY_BangNK + HD + 170, "LA.DIM")
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + HD + 170 + 15, 70, SL_3_2 & "%%c" & Fi_3_2, "LA.TEXT", 0.7)
                    AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 70, pY_BangNK + HD + 170, 70, "LA.KHAC")
                End If

                If cb_4_Lop2.Checked = True Then
                    AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + 110, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + 250, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200, pY_BangNK + 250, "LA.DIM")
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250, pY_BangNK + 250 + 15, 70, SL_4_2 & "%%c" & Fi_4_2, "LA.TEXT", 0.7)
                    AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 70, pY_BangNK + 250, 70, "LA.KHAC")
                End If
                If cbThepBoSung.Checked = True Then

                    AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990, pY_BangNK + HD / 2, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990, pY_BangNK + HD + 170, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200, pY_BangNK + HD + 170, "LA.DIM")
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200, pY_BangNK + HD + 170 + 15, 70, SL_6 & "%%c" & Fi_6, "LA.TEXT", 0.7)
                    AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200 - 70, pY_BangNK + HD + 170, 70, "LA.KHAC")

                    AddLeader3(pX_BangNK + CCuoiMong - CDDH + 70 + 1200, pY_BangNK + HD / 2 + 15, pX_BangNK + CCuoiMong - CDDH + 70 + 1200, pY_BangNK + HD + 170, pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200, pY_BangNK + HD + 170, "LA.DIM")
                    AddLeader3(pX_BangNK + CCuoiMong - CDDH + 70 + 1600, pY_BangNK + HD / 2 + 15, pX_BangNK + CCuoiMong - CDDH + 70 + 1200, pY_BangNK + HD + 170, pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200, pY_BangNK + HD + 170, "LA.DIM")
                    Addtext(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200, pY_BangNK + HD + 170 + 15, 70, "%%c" & Fi_7 & "a" & A_7, "LA.TEXT", 0.7)
                    AddCircle(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200 - 70, pY_BangNK + HD + 170, 70, "LA.KHAC")
                End If
                ' Mark d symbol: a line at y = 250 spanning ±230 around the anchor, crossed by
                ' three slashes at -200, 0 and +200, each 40 wide, going from 270 on the left down
                ' to 230. The leader starts 100 left of the anchor and drops to -220.
                VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 230, 250, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 230, 250, "LA.DIM", pX_BangNK + CCuoiMong, pY_BangNK)
                VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 200 - 20, 270, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 200 + 20, 270 - 40, "LA.DIM", pX_BangNK + CCuoiMong, pY_BangNK)
                VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 20, 270, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 20, 270 - 40, "LA.DIM", pX_BangNK + CCuoiMong, pY_BangNK)
                VeDoanThang(Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 - 20, 270, Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 200 + 20, 270 - 40, "LA.DIM", pX_BangNK + CCuoiMong, pY_BangNK)
                AddLeader3(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100, pY_BangNK + 250, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100, pY_BangNK - 220, pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100 - 315, pY_BangNK - 220, "LA.DIM")
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100 - 295, pY_BangNK - 220 + 15, 70, "%%c" & Fi_5 & "a" & A_5, "LA.TEXT", 0.7)
                Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100 - 392, pY_BangNK - 220 - 43, 70, "d", "LA.TEXT", 0.7)
                AddCircle(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 - 100 - 385, pY_BangNK - 220, 70, "LA.KHAC")

                'Ghi số hiệu thép
                If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
                    ' Mark numbers 5 to 8 follow the same order as in the section and the
                    ' schedule, placed beside the circles drawn above.
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + 250 - 32, 70, "5", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + 250 - 32, 70, "6", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + 250 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)
                ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + HD + 170 - 32, 70, "5", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 250 + 200 + 58, pY_BangNK + 250 - 32, 70, "6", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong + Liv_MB.Items(ii + 1).SubItems.Item(1).Text / 2 + 990 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "7", "LA.TEXT", 0.7)
                    Addtext(pX_BangNK + CCuoiMong - CDDH + 70 + 1200 - 200 - 84, pY_BangNK + HD + 170 - 32, 70, "8", "LA.TEXT", 0.7)
                End If

            End If
            ' NewProject with the TY name runs on every pass before the TY block is put under this
            ' row's axis, 470 below y = 0. The row's mark is written at y = -633.
            NewProject("TY", "Data\Template.dwg")
            Insert_Block1(CCuoiMong, -dtp - 370, "TY", pX_BangNK, pY_BangNK)
            Addtext(pX_BangNK + CCuoiMong - 20, pY_BangNK - dtp - 533, 100, Ma_Hieu, "LA.TEXT", 0.7)
        Next
        '****************
        '--Vẽ thép mới cho phần móng
        Dim LmDai_new As Integer = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text)
        Dim pX_BangNK_new As Decimal = pt.X - LmDai_new - Cp_phai - 2000
        Dim pY_BangNK_new As Decimal = pt.Y + 0
        Dim So_mong As Integer = Liv_MB.Items.Count - 1
        Dim CDDM_dau As Integer = Liv_MB.Items(0).SubItems.Item(3).Text

        'Thép móng từ trái sang phải
        Polyline4_BT(pX_BangNK_new - CCuoibang + 70 + 25, pY_BangNK_new + 75 + 10, pX_BangNK_new - CCuoibang + 30 + 25, pY_BangNK_new + 45 + 10, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 30 - 25, pY_BangNK_new + 45 + 10, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 70 - 25, pY_BangNK_new + 75 + 10, "LA.TC", 0)

        'Thép móng từ phải sang trái
        Polyline4_BT(pX_BangNK_new - Cp_trai + 70, pY_BangNK_new + 75, pX_BangNK_new - Cp_trai + 30, pY_BangNK_new + 45, pX_BangNK_new + LmDai_new + Cp_phai - 30, pY_BangNK_new + 45, pX_BangNK_new + LmDai_new + Cp_phai - 70, pY_BangNK_new + 75, "LA.TC", 0)

        ' Three-sided bar: up the left side at x = -CCuoibang + 55 from y = 55 to HD - 125, a 70
        ' cut corner to the top at HD - 55, across, then down the right side to 55. m_x1 sets the
        ' top inset, and m_y1 only feeds the last argument, which comes to about -0.414.
        Dim m_x1 As Double = 55
        Dim m_y1 As Double = 70
        Dim tx1 As Double = pX_BangNK_new - CCuoibang + 55
        Dim ty1 As Double = pY_BangNK_new + 55
        Dim tx2 As Double = pX_BangNK_new - CCuoibang + 55
        Dim ty2 As Double = pY_BangNK_new + HD - 125
        Dim tx3 As Double = pX_BangNK_new - CCuoibang + 55 + 70
        Dim ty3 As Double = pY_BangNK_new + HD - m_x1
        Dim tx4 As Double = pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 125
        Dim ty4 As Double = pY_BangNK_new + HD - m_x1
        Dim tx5 As Double = pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 55
        Dim ty5 As Double = pY_BangNK_new + HD - 125
        Dim tx6 As Double = pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 55
        Dim ty6 As Double = pY_BangNK_new + 55
        AddPolylinethep3canh(tx1, ty1, tx2, ty2, tx3, ty3, tx4, ty4, tx5, ty5, tx6, ty6, "LA.TC", 0, -(m_y1 / 3.4142) / (m_y1 / 1.4142))

        'Dim chiều cao bên trái
        AddDim(pX_BangNK_new - Cp_trai - 250, pY_BangNK_new - dtp, pX_BangNK_new - Cp_trai - 250, pY_BangNK_new, pX_BangNK_new - Cp_trai - 250 - 150, pY_BangNK_new, 90)
        ' Height chains at both ends repeat the section's chain 250 outside each cantilever, with
        ' dimension lines placed outward on the left and on the right.
        AddDim(pX_BangNK_new - Cp_trai - 250, pY_BangNK_new, pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + h1, pX_BangNK_new - Cp_trai - 250 - 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + h1, pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + h1 + h2, pX_BangNK_new - Cp_trai - 250 - 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + h1 + h2, pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + HD, pX_BangNK_new - Cp_trai - 250 - 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new - Cp_trai - 250, pY_BangNK_new, pX_BangNK_new - Cp_trai - 250, pY_BangNK_new + HD, pX_BangNK_new - Cp_trai - 250 - khaculaHD - 150, pY_BangNK_new, 90)
        'Dim chiều cao bên phải
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new - dtp, pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new, pX_BangNK_new + LmDai_new + Cp_phai + 250 + 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new, pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + h1, pX_BangNK_new + LmDai_new + Cp_phai + 250 + 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + h1, pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + h1 + h2, pX_BangNK_new + LmDai_new + Cp_phai + 250 + 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + h1 + h2, pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + HD, pX_BangNK_new + LmDai_new + Cp_phai + 250 + 150, pY_BangNK_new, 90)
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new, pX_BangNK_new + LmDai_new + Cp_phai + 250, pY_BangNK_new + HD, pX_BangNK_new + LmDai_new + Cp_phai + 250 + khaculaHD + 150, pY_BangNK_new, 90)
        'Dim phần công xôn và lót
        AddDim(pX_BangNK_new - Cp_trai - dtp, pY_BangNK_new - 250, pX_BangNK_new - Cp_trai, pY_BangNK_new - 250, pX_BangNK_new, pY_BangNK_new - 250 - 150, 0)
        ' Band and cantilever dimensions at y = -250, for both ends.
        AddDim(pX_BangNK_new - Cp_trai, pY_BangNK_new - 250, pX_BangNK_new, pY_BangNK_new - 250, pX_BangNK_new, pY_BangNK_new - 250 - 150, 0)
        AddDim(pX_BangNK_new + LmDai_new + Cp_phai, pY_BangNK_new - 250, pX_BangNK_new + LmDai_new + Cp_phai + dtp, pY_BangNK_new - 250, pX_BangNK_new, pY_BangNK_new - 250 - 150, 0)
        AddDim(pX_BangNK_new + LmDai_new, pY_BangNK_new - 250, pX_BangNK_new + LmDai_new + Cp_phai, pY_BangNK_new - 250, pX_BangNK_new, pY_BangNK_new - 250 - 150, 0)
        'VẼ CAO ĐỘ
        Insert_Block1(-880 - Cp_trai, 0, "CAODO", pX_BangNK_new, pY_BangNK_new)
        Addtext(pX_BangNK_new - 880 - Cp_trai + 107, pY_BangNK_new + 62, 70, "-" & CDM, "LA.TEXT", 0.7)
        Insert_Block1(-880 - Cp_trai, HD, "CAODO", pX_BangNK_new, pY_BangNK_new)
        Addtext(pX_BangNK_new - 880 - Cp_trai + 107, pY_BangNK_new + HD + 62, 70, "-" & CDM - HD, "LA.TEXT", 0.7)
        Insert_Block1(470 + LmDai_new + Cp_phai, 0, "CAODO", pX_BangNK_new, pY_BangNK_new)
        Addtext(pX_BangNK_new + 470 + LmDai_new + Cp_phai + 107, pY_BangNK_new + 62, 70, "-" & CDM, "LA.TEXT", 0.7)
        Insert_Block1(470 + LmDai_new + Cp_phai, HD, "CAODO", pX_BangNK_new, pY_BangNK_new)
        Addtext(pX_BangNK_new + 470 + LmDai_new + Cp_phai + 107, pY_BangNK_new + HD + 62, 70, "-" & CDM - HD, "LA.TEXT", 0.7)
        ' Title 800 left of the middle of the elevation. LmDai_new is Integer-rounded, so a column
        ' value of 12345.6 prints L= 12.346 m.
        Addtext(pX_BangNK_new + LmDai_new / 2 - 800, pY_BangNK_new - 850, 100, "%%uMÓNG " & ToUnicode(TenCauKien, True, False) & " (SL: " & SoLuong & ")" & "L= " & Math.Round(LmDai_new / 1000, 3) & " m", "LA.TEXT", 0.7)

        'Nối thép cho móng mới
        If cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = False Then
            ' Extra continuous bars follow the same eight-way choice. The second top row is a
            ' straight line at HD - 110, and the second bottom row is the first bottom bar raised
            ' 55. The middle row is a line at HD/2 with tie circles.
            VeDoanThang(-CCuoibang + 55, HD - 110, LmDai_new + Chieurong - CDDH_cuoi - 55, HD - 110, "LA.TC", pX_BangNK_new, pY_BangNK_new)
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            Polyline4_BT(pX_BangNK_new - CCuoibang + 70 + 25, pY_BangNK_new + 75 + 10 + 55, pX_BangNK_new - CCuoibang + 30 + 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 30 - 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 70 - 25, pY_BangNK_new + 75 + 10 + 55, "LA.TC", 0)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = False Then
            VeDoanThang(-CCuoibang + 55, HD - 110, LmDai_new + Chieurong - CDDH_cuoi - 55, HD - 110, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            Polyline4_BT(pX_BangNK_new - CCuoibang + 70 + 25, pY_BangNK_new + 75 + 10 + 55, pX_BangNK_new - CCuoibang + 30 + 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 30 - 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 70 - 25, pY_BangNK_new + 75 + 10 + 55, "LA.TC", 0)
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            VeDoanThang(-CCuoibang + 55, HD / 2, LmDai_new + Chieurong - CDDH_cuoi - 55, HD / 2, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            ' Tie circles at 400 spacing from -CCuoibang + 70, at HD/2 + 15, with count (LmDai_new
            ' - 110)/400 + 1 rounded; 10000 gives 25.7, so 26.
            Dim gc_new As Integer = ((LmDai_new - 110) / 400 + 1)
            VeDuongTron_Hacth_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_new, 400)
            VeDuongTron_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_new, 400)
        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = False And cbThepBoSung.Checked = True Then
            VeDoanThang(-CCuoibang + 55, HD - 110, LmDai_new + Chieurong - CDDH_cuoi - 55, HD - 110, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            VeDoanThang(-CCuoibang + 55, HD / 2, LmDai_new + Chieurong - CDDH_cuoi - 55, HD / 2, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            Dim gc_new_3 As Integer = ((LmDai_new - 110) / 400 + 1)
            VeDuongTron_Hacth_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_new_3, 400)
            VeDuongTron_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_new_3, 400)
        ElseIf cb_3_Lop2.Checked = False And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then

            Polyline4_BT(pX_BangNK_new - CCuoibang + 70 + 25, pY_BangNK_new + 75 + 10 + 55, pX_BangNK_new - CCuoibang + 30 + 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 30 - 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 70 - 25, pY_BangNK_new + 75 + 10 + 55, "LA.TC", 0)
            VeDoanThang(-CCuoibang + 55, HD / 2, LmDai_new + Chieurong - CDDH_cuoi - 55, HD / 2, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            Dim gc_4_6 As Integer = ((LmDai_new - 110) / 400 + 1)
            VeDuongTron_Hacth_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_4_6, 400)
            VeDuongTron_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_4_6, 400)

        ElseIf cb_3_Lop2.Checked = True And cb_4_Lop2.Checked = True And cbThepBoSung.Checked = True Then
            VeDoanThang(-CCuoibang + 55, HD - 110, LmDai_new + Chieurong - CDDH_cuoi - 55, HD - 110, "LA.TC", pX_BangNK_new, pY_BangNK_new)

            Polyline4_BT(pX_BangNK_new - CCuoibang + 70 + 25, pY_BangNK_new + 75 + 10 + 55, pX_BangNK_new - CCuoibang + 30 + 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 30 - 25, pY_BangNK_new + 45 + 10 + 55, pX_BangNK_new + LmDai_new + Chieurong - CDDH_cuoi - 70 - 25, pY_BangNK_new + 75 + 10 + 55, "LA.TC", 0)
            VeDoanThang(-CCuoibang + 55, HD / 2, LmDai_new + Chieurong - CDDH_cuoi - 55, HD / 2, "LA.TC", pX_BangNK_new, pY_BangNK_new)
            Dim gc_4_6 As Integer = ((LmDai_new - 110) / 400 + 1)
            VeDuongTron_Hacth_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_4_6, 400)
            VeDuongTron_Array(pX_BangNK_new - CCuoibang + 70, pY_BangNK_new + HD / 2 + 15, 15, "LA.TC", 0, 0, gc_4_6, 400)
        End If
        ' The form, hidden during drawing, is closed once the elevation is done.
        Me.Close()
    End Sub
End Class
