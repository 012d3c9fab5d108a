' Draws a full twin-column footing sheet into the AutoCAD drawing from the values on this form.
' The sheet holds a plan, a section A-A 1500 above the plan, a six-row rebar schedule, and a
' second plan beside the schedule whose outline polyline carries extended data. VE_MONGDOI hides
' the form and takes a pick through ChonDiemChen. It then reads cover, text height, anchorage and
' hatch settings from the REGEDIT_MD registry key and converts the text boxes to numbers. Geometry
' is computed in local coordinates with the footing's lower-left corner at 0,0, then passed to
' drawing helpers with a separate X/Y offset (pt's coordinates, the section origin or the schedule
' origin), so the same local points can be drawn in more than one place. Every Insert_Block1 call
' here comes after a NewProject call naming the same block with Data\Template.dwg, and the
' schedule's counts, lengths and diameters are reused at the end to total the weights stored on
' the polyline.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class Main_mong_doi
    Inherits Form

    ''' <summary>
    ''' Takes no arguments: every input comes from the form's controls, the registry key REGEDIT_MD
    ''' and the fields pt and SYS_GET_OUT2.
    ''' </summary>
    Public Sub VE_MONGDOI()
        ' With On Error Resume Next any statement that raises an error is skipped and execution
        ' goes on with the next one, so a text box whose text cannot be converted leaves its
        ' variable at 0 and the drawing proceeds with that value.
        On Error Resume Next
        ' The form is hidden before the pick and shown again only on the cancel path below; this
        ' method does not show it again after a completed drawing.
        Hide()
        ' After this call pt's X and Y are the offset for the first plan and, through x_goc_mc,
        ' y_goc_mc and x_mb2, the base for every other placement.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng đôi...")
        ' When SYS_GET_OUT2 is set after the pick, the form is shown again and nothing is drawn;
        ' every drawing step lives in the Else branch.
        If SYS_GET_OUT2 Then
            MyBase.Show()
        Else
            '{Get gia tri trong CauHinh!}
            Dim baove_thep, kc2dim, caochu, Neo_thep, thep_chan_Cot, hatch_bt As Decimal
            Dim ky_hieu_rai_thep As String
            ' GetValue returns Nothing when a value is missing, and Nothing converts to 0 for
            ' these Decimal variables, so an absent setting makes baove_thep, kc2dim, caochu,
            ' Neo_thep, thep_chan_Cot or hatch_bt zero.
            baove_thep = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)
            ky_hieu_rai_thep = My.Computer.Registry.GetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", Nothing)
            kc2dim = My.Computer.Registry.GetValue(REGEDIT_MD, "kc2dim_MD", Nothing)
            caochu = My.Computer.Registry.GetValue(REGEDIT_MD, "caochu_MD", Nothing)
            Neo_thep = My.Computer.Registry.GetValue(REGEDIT_MD, "Neo_thep_MD", Nothing)
            thep_chan_Cot = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
            hatch_bt = My.Computer.Registry.GetValue(REGEDIT_MD, "hatch_bt_MD", Nothing)

            ' As the coordinates below use them, X1..X5 split the length into left overhang,
            ' column 1, gap, column 2 and right overhang, and Y1..Y3 split the width into lower
            ' overhang, column depth and upper overhang.
            Dim X1, X2, X3, X4, X5, Y1, Y2, Y3, Hg, Hcom, Hcm, Hdm, btl As Double
            X1 = txt_X1.Text : X2 = txt_X2.Text : X3 = txt_X3.Text : X4 = txt_X4.Text : X5 = txt_X5.Text
            Y1 = txt_Y1.Text : Y2 = txt_Y2.Text : Y3 = txt_Y3.Text
            ' Section heights stack from the footing underside upward in the order Hdm, Hcm, Hcom,
            ' Hg; btl is the margin drawn around the plan and below the section.
            Hg = txt_Hg.Text
            Hcom = txt_Hcom.Text
            Hcm = txt_Hcm.Text
            Hdm = txt_Hdm.Text
            btl = txt_btl.Text

            ' a and b both take the cover from the registry: a trims bar and stirrup lengths in
            ' the schedule, and b insets stirrups and bars inside the columns on the plan.
            Dim a, b, c As Double
            a = baove_thep
            b = baove_thep
            c = 50 'chieu day bt don

            Dim SL_Cx3, SL_Cy3, SL_Cx5, SL_Cy5 As Double
            Dim DK_Thep3, DK_Thep4, DK_Thep5, DK_Thep6 As Double
            Dim a4, a6 As Double
            ' The two bar counts of each column are added for the label and schedule of marks 3
            ' and 5, and halved, with constants added or removed, to lay out bars on the plan and
            ' in the section.
            SL_Cx3 = txt_SL_Cx3.Text : SL_Cy3 = txt_SL_Cy3.Text
            DK_Thep3 = txt_DK_Thep3.Text : DK_Thep4 = txt_DK_Thep4.Text
            a4 = txt_a4.Text
            SL_Cx5 = txt_SL_Cx5.Text : SL_Cy5 = txt_SL_Cy5.Text
            DK_Thep5 = txt_DK_Thep5.Text
            DK_Thep6 = txt_DK_Thep6.Text : a6 = txt_a6.Text
            'lay du lieu tren giao dien
            Dim FaX1, a_X1, FaY2, a_Y2 As Double
            Dim str_x1, str_y2, str_thep3, str_thep4, str_thep5, str_thep6 As String
            FaX1 = txt_FaX1.Text : a_X1 = txt_a_X1.Text
            FaY2 = txt_FaY2.Text : a_Y2 = txt_a_Y2.Text
            ' Labels use AutoCAD's %%c control code for the diameter sign; FaX1 = 12 and a_X1 =
            ' 150 give %%c12, then ky_hieu_rai_thep, then 150.
            str_x1 = "%%c" & FaX1 & ky_hieu_rai_thep & a_X1
            str_y2 = "%%c" & FaY2 & ky_hieu_rai_thep & a_Y2
            ' The parentheses add the two counts before concatenation, so 4 and 4 with DK_Thep3 =
            ' 16 give 8%%c16 rather than joined digits.
            str_thep3 = (SL_Cx3 + SL_Cy3) & "%%c" & DK_Thep3
            str_thep4 = "%%c" & DK_Thep4 & ky_hieu_rai_thep & a4
            str_thep5 = (SL_Cx5 + SL_Cy5) & "%%c" & DK_Thep5
            str_thep6 = "%%c" & DK_Thep6 & ky_hieu_rai_thep & a6

            '-----------------------------------------------------------------------
            ' MẶT BẰNG MÓNG ĐÔI
            Dim X_A, Y_A, X_B, Y_B, X_C, Y_C, X_D, Y_D As Double
            Dim x_cot1_1, y_cot1_1, x_cot1_2, y_cot1_2, x_cot1_3, y_cot1_3, x_cot1_4, y_cot1_4 As Double
            Dim x_cot2_1, y_cot2_1, x_cot2_2, y_cot2_2, x_cot2_3, y_cot2_3, x_cot2_4, y_cot2_4 As Double
            Dim x_bt1, y_bt1, x_bt2, y_bt2, x_bt3, y_bt3, x_bt4, y_bt4 As Double
            ' A-B-C-D are the footing corners counter-clockwise from the origin, cot1 and cot2 the
            ' corners of the two columns in the same order, and bt1..bt4 the outer rectangle grown
            ' by btl on every side; with X1..X5 = 300, 400, 1200, 400, 300 column 1 spans 300 to
            ' 700, column 2 spans 1900 to 2300 and the footing is 2600 long.
            X_A = 0 : Y_A = 0
            X_B = X1 + X2 + X3 + X4 + X5 : Y_B = 0
            X_C = X1 + X2 + X3 + X4 + X5 : Y_C = Y1 + Y2 + Y3
            X_D = 0 : Y_D = Y1 + Y2 + Y3
            x_cot1_1 = X1 : y_cot1_1 = Y1
            x_cot1_2 = X1 + X2 : y_cot1_2 = Y1
            x_cot1_3 = X1 + X2 : y_cot1_3 = Y1 + Y2
            x_cot1_4 = X1 : y_cot1_4 = Y1 + Y2
            x_cot2_1 = X1 + X2 + X3 : y_cot2_1 = Y1
            x_cot2_2 = X1 + X2 + X3 + X4 : y_cot2_2 = Y1
            x_cot2_3 = X1 + X2 + X3 + X4 : y_cot2_3 = Y1 + Y2
            x_cot2_4 = X1 + X2 + X3 : y_cot2_4 = Y1 + Y2
            x_bt1 = -btl : y_bt1 = -btl
            x_bt2 = X1 + X2 + X3 + X4 + X5 + btl : y_bt2 = -btl
            x_bt3 = X1 + X2 + X3 + X4 + X5 + btl : y_bt3 = Y1 + Y2 + Y3 + btl
            x_bt4 = -btl : y_bt4 = Y1 + Y2 + Y3 + btl

            Dim Xa, Xb, Xc, Xd As Double
            ' Each of Xa to Xd is 50, or 0 on a side whose overhang (X1, X5, Y1 or Y3) is zero,
            ' so one zero edge leaves the neck flush with the columns only on that side.
            Xa = 50 : Xb = 50 : Xc = 50 : Xd = 50
            If X1 = 0 Then
                Xa = 0
            End If
            If X5 = 0 Then
                Xb = 0
            End If
            If Y1 = 0 Then
                Xc = 0
            End If
            If Y3 = 0 Then
                Xd = 0
            End If
            ' These four points are the neck rectangle, the box around both columns widened by Xa,
            ' Xb, Xc and Xd; with X1 = 300 and Xa = 50 its left edge is at 250, and with X1 = 0 it
            ' sits at 0.
            Dim x1_phi_cx_by, y1_phi_cx_by, x2_phi_cx_by, y2_phi_cx_by, x3_phi_cx_by, y3_phi_cx_by, x4_phi_cx_by, y4_phi_cx_by As Double
            x1_phi_cx_by = X1 - Xa : y1_phi_cx_by = Y1 - Xc
            x2_phi_cx_by = X1 + X2 + X3 + X4 + Xb : y2_phi_cx_by = Y1 - Xc
            x3_phi_cx_by = X1 + X2 + X3 + X4 + Xb : y3_phi_cx_by = Y1 + Y2 + Xd
            x4_phi_cx_by = X1 - Xa : y4_phi_cx_by = Y1 + Y2 + Xd
            'tien hanh ve
            hinh_vuong(X_A, Y_A, X_C, Y_C, "LA.BT", 0, pt.X, pt.Y)
            hinh_vuong(x_bt1, y_bt1, x_bt3, y_bt3, "LA.KHAC", 0, pt.X, pt.Y)
            hinh_vuong(x1_phi_cx_by, y1_phi_cx_by, x3_phi_cx_by, y3_phi_cx_by, "LA.KHAC", 0, pt.X, pt.Y)
            hinh_vuong(x_cot1_1, y_cot1_1, x_cot1_3, y_cot1_3, "LA.BT", 0, pt.X, pt.Y)
            hinh_vuong(x_cot2_1, y_cot2_1, x_cot2_3, y_cot2_3, "LA.BT", 0, pt.X, pt.Y)

            ' Each footing corner is joined to the matching neck corner; a side with zero overhang
            ' has its Xa..Xd at 0, so that line runs along the footing edge, matching the vertical
            ' face the section draws in the same case.
            Addline1(X_A, Y_A, x1_phi_cx_by, y1_phi_cx_by, "LA.KHAC", pt.X, pt.Y)
            Addline1(X_D, Y_D, x4_phi_cx_by, y4_phi_cx_by, "LA.KHAC", pt.X, pt.Y)
            Addline1(X_B, Y_B, x2_phi_cx_by, y2_phi_cx_by, "LA.KHAC", pt.X, pt.Y)
            Addline1(X_C, Y_C, x3_phi_cx_by, y3_phi_cx_by, "LA.KHAC", pt.X, pt.Y)

            ' chieu_day is the total length along X and chieu_rong the total width along Y; they
            ' pick and place the plan block, position its labels, and feed the schedule and the
            ' extended data.
            Dim chieu_day As Double
            chieu_day = X1 + X2 + X3 + X4 + X5
            Dim chieu_rong As Double
            chieu_rong = Y1 + Y2 + Y3

            ' The plan block is chosen by width in steps of 200: chieu_rong = 1000 gives X1000,
            ' 1300 gives X1400, and anything over 2200 falls back to X1000. Each choice passes
            ' chieu_day and chieu_rong as the first two arguments.
            If chieu_rong <= 1000 Then
                NewProject("X1000", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1000", pt.X, pt.Y)
            ElseIf chieu_rong <= 1200 Then
                NewProject("X1200", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1200", pt.X, pt.Y)
            ElseIf chieu_rong <= 1400 Then
                NewProject("X1400", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1400", pt.X, pt.Y)

            ElseIf chieu_rong <= 1600 Then
                NewProject("X1600", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1600", pt.X, pt.Y)

            ElseIf chieu_rong <= 1800 Then
                NewProject("X1800", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1800", pt.X, pt.Y)

            ElseIf chieu_rong <= 2000 Then
                NewProject("X2000", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X2000", pt.X, pt.Y)

            ElseIf chieu_rong <= 2200 Then
                NewProject("X2200", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X2200", pt.X, pt.Y)
            Else
                NewProject("X1000", "Data\Template.dwg")
                Insert_Block1(chieu_day, chieu_rong, "X1000", pt.X, pt.Y)
            End If

            ' Marks 1 and 2 and their bar texts sit at fixed offsets from (chieu_day, chieu_rong),
            ' so they follow the footing size whichever block was chosen.
            AddTextok(chieu_day - 509, chieu_rong + 227, str_x1, caochu, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            AddTextok(chieu_day + 120, chieu_rong - 237, str_y2, caochu, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

            AddTextok(chieu_day - 606, chieu_rong + 169, "1", caochu, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            AddTextok(chieu_day + 525, chieu_rong - 286, "2", caochu, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

            'dai cot
            VeDaiHCN(x_cot1_1, y_cot1_1, x_cot1_3, y_cot1_3, "LA.TD", 2, b, pt.X, pt.Y)
            VeDaiHCN(x_cot2_1, y_cot2_1, x_cot2_3, y_cot2_3, "LA.TD", 2, b, pt.X, pt.Y)

            'thep doc cot
            Hacth_Array2(x_cot1_1 + b + 25, y_cot1_1 + b + 25, 15, "LA.TC", "LA.TC", 2, SL_Cy3 / 2 + 2, X2 - 2 * (b + 25), Y2 - 2 * (b + 25), pt.X, pt.Y)
            Hacth_Array2(x_cot1_1 + b + 25, y_cot1_1 + b + 25, 15, "LA.TC", "LA.TC", SL_Cx3 / 2, 2, X2 - 2 * (b + 25), Y2 - 2 * (b + 25), pt.X, pt.Y)
            Hacth_Array2(x_cot2_1 + b + 25, y_cot2_1 + b + 25, 15, "LA.TC", "LA.TC", 2, SL_Cy5 / 2 + 2, X4 - 2 * (b + 25), Y2 - 2 * (b + 25), pt.X, pt.Y)
            Hacth_Array2(x_cot2_1 + b + 25, y_cot2_1 + b + 25, 15, "LA.TC", "LA.TC", SL_Cx5 / 2, 2, X4 - 2 * (b + 25), Y2 - 2 * (b + 25), pt.X, pt.Y)

            ' duong vach kich thuoc
            mdlMongBang.AddDimBEPHOT(x_bt1, y_bt1 - 100, X_A, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(X_A, y_bt1 - 100, x_cot1_1, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_cot1_1, y_bt1 - 100, x_cot1_2, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_cot1_2, y_bt1 - 100, x_cot2_1, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_cot2_1, y_bt1 - 100, x_cot2_2, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_cot2_2, y_bt1 - 100, X_B, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(X_B, y_bt1 - 100, x_bt2, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim, 0, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(X_A, y_bt1 - 100, X_B, y_bt1 - 100, 0, y_bt1 - 100 - kc2dim - 200, 0, pt.X, pt.Y)

            ' The left chain repeats this vertically with rotation 90: margin, Y1, column depth,
            ' Y3, margin, then the footing width 200 further out.
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, y_bt1, x_bt1 - 100, Y_A, x_bt1 - 100 - kc2dim, 0, 90, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, Y_A, x_bt1 - 100, y_cot1_1, x_bt1 - 100 - kc2dim, 0, 90, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, y_cot1_1, x_bt1 - 100, y_cot1_4, x_bt1 - 100 - kc2dim, 0, 90, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, y_cot1_4, x_bt1 - 100, Y_D, x_bt1 - 100 - kc2dim, 0, 90, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, Y_D, x_bt1 - 100, y_bt4, x_bt1 - 100 - kc2dim, 0, 90, pt.X, pt.Y)
            mdlMongBang.AddDimBEPHOT(x_bt1 - 100, Y_A, x_bt1 - 100, Y_D, x_bt1 - 100 - kc2dim - 200, 0, 90, pt.X, pt.Y)
            '-------------------------------'LEADER'----------------------------------------
            Addline1(x_cot1_1 + b + 25, y_cot1_1 + b + 25, x_cot1_3 - b - 25, y_cot1_3 - b - 25, "LA.KHAC", pt.X, pt.Y)
            Addline1(x_cot1_4 + b + 25, y_cot1_4 - b - 25, x_cot1_2 - b - 25, y_cot1_2 + b + 25, "LA.KHAC", pt.X, pt.Y)
            KHT_tren_trai_1(x_cot1_1 + X2 / 2, y_cot1_1 + Y2 / 2, 0, "LA.DIM", caochu, str_thep3, "3", caochu, 0.7, "LA.TEXT", pt.X, pt.Y)
            KHT_duoi_trai_1(x_cot1_1 + X2 / 2, y_cot1_1 + b, 0, "LA.DIM", caochu, str_thep4, "4", caochu, 0.7, "LA.TEXT", pt.X, pt.Y)
            Addline1(x_cot2_1 + b + 25, y_cot2_1 + b + 25, x_cot2_3 - b - 25, y_cot2_3 - b - 25, "LA.KHAC", pt.X, pt.Y)
            Addline1(x_cot2_4 + b + 25, y_cot2_4 - b - 25, x_cot2_2 - b - 25, y_cot2_2 + b + 25, "LA.KHAC", pt.X, pt.Y)
            KHT_tren_trai_1(x_cot2_1 + X4 / 2, y_cot2_1 + Y2 / 2, 0, "LA.DIM", caochu, str_thep5, "5", caochu, 0.7, "LA.TEXT", pt.X, pt.Y)
            KHT_duoi_trai_1(x_cot2_1 + X4 / 2, y_cot2_1 + b, 0, "LA.DIM", caochu, str_thep6, "6", caochu, 0.7, "LA.TEXT", pt.X, pt.Y)
            'GHI CHU
            AddPL2(x_bt1 - 200, y_cot1_4 + 50, x_bt1 - 50, y_cot1_4 + 50, "LA.KHAC", 2, pt.X, pt.Y)
            AddTextok(x_bt1 - 160, y_cot1_4 + 50 + 20, "A", caochu + 30, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            AddPL2(x_bt2 + 200, y_cot1_4 + 50, x_bt2 + 50, y_cot1_4 + 50, "LA.KHAC", 2, pt.X, pt.Y)
            AddTextok(x_bt2 + 90, y_cot1_4 + 50 + 20, "A", caochu + 30, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            'CHU THICH
            AddTextok(880, -900, "%%UMẶT BẰNG MÓNG ĐÔI", caochu + 30, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

            '-----------------------------------------------------------------------
            ' MẶT CẮT A-A
            Dim x_mc1, y_mc1, x_mc2, y_mc2, x_mc3, y_mc3, x_mc4, y_mc4, x_mc5, y_mc5, x_mc6, y_mc6, x_mc7, y_mc7, x_mc8, y_mc8, x_mc9, y_mc9, x_mc10, y_mc10 As Decimal
            Dim x_mc11, y_mc11, x_mc12, y_mc12, x_mc13, y_mc13, x_mc14, y_mc14, x_mc15, y_mc15, x_mc16, y_mc16, x_mc17, y_mc17, x_mc18, y_mc18, x_mc19, y_mc19, x_mc20, y_mc20 As Decimal
            Dim x_mc21, y_mc21, x_mc22, y_mc22, x_mc23, y_mc23, x_mc24, y_mc24, x_mc25, y_mc25, x_mc26, y_mc26, x_mc27, y_mc27, x_mc28, y_mc28, x_mc29, y_mc29, x_mc30, y_mc30 As Decimal
            Dim x_goc_mc, y_goc_mc As Decimal
            ' Section points mc1..mc30 use the plan's x values, and y is measured up from the
            ' footing underside; mc27..mc30 are the margin rectangle below the footing, and x_mc4
            ' and x_mc21 take Xb and Xa so the section's slopes match the plan's neck.
            x_mc1 = 0 : y_mc1 = 0
            x_mc2 = X1 + X2 + X3 + X4 + X5 : y_mc2 = 0
            x_mc3 = X1 + X2 + X3 + X4 + X5 : y_mc3 = Hdm
            x_mc4 = X1 + X2 + X3 + X4 + Xb : y_mc4 = Hdm + Hcm
            x_mc5 = X1 + X2 + X3 + X4 : y_mc5 = Hdm + Hcm
            x_mc6 = X1 + X2 + X3 + X4 : y_mc6 = Hdm + Hcm + Hcom
            x_mc7 = X1 + X2 + X3 + X4 + X5 : y_mc7 = Hdm + Hcm + Hcom
            x_mc8 = X1 + X2 + X3 + X4 + X5 : y_mc8 = Hdm + Hcm + Hcom + Hg
            x_mc9 = X1 + X2 + X3 + X4 : y_mc9 = Hdm + Hcm + Hcom + Hg
            x_mc10 = X1 + X2 + X3 + X4 : y_mc10 = Hdm + Hcm + Hcom + Hg + 100
            x_mc11 = X1 + X2 + X3 : y_mc11 = Hdm + Hcm + Hcom + Hg + 100
            x_mc12 = X1 + X2 + X3 : y_mc12 = Hdm + Hcm + Hcom + Hg
            x_mc13 = X1 + X2 : y_mc13 = Hdm + Hcm + Hcom + Hg
            x_mc14 = X1 + X2 : y_mc14 = Hdm + Hcm + Hcom + Hg + 100
            x_mc15 = X1 : y_mc15 = Hdm + Hcm + Hcom + Hg + 100
            x_mc16 = X1 : y_mc16 = Hdm + Hcm + Hcom + Hg
            x_mc17 = 0 : y_mc17 = Hdm + Hcm + Hcom + Hg
            x_mc18 = 0 : y_mc18 = Hdm + Hcm + Hcom
            x_mc19 = X1 : y_mc19 = Hdm + Hcm + Hcom
            x_mc20 = X1 : y_mc20 = Hdm + Hcm
            x_mc21 = X1 - Xa : y_mc21 = Hdm + Hcm
            x_mc22 = 0 : y_mc22 = Hdm
            x_mc23 = X1 + X2 : y_mc23 = Hdm + Hcm
            x_mc24 = X1 + X2 + X3 : y_mc24 = Hdm + Hcm
            x_mc25 = X1 + X2 + X3 : y_mc25 = Hdm + Hcm + Hcom
            x_mc26 = X1 + X2 : y_mc26 = Hdm + Hcm + Hcom
            x_mc27 = -btl : y_mc27 = 0
            x_mc28 = -btl : y_mc28 = -btl
            x_mc29 = X1 + X2 + X3 + X4 + X5 + btl : y_mc29 = -btl
            x_mc30 = X1 + X2 + X3 + X4 + X5 + btl : y_mc30 = 0
            ' The section shares the plan's X origin, so its column faces line up vertically with
            ' the plan. It sits 1500 above the plan's top edge, which for Y1..Y3 summing to 1000
            ' is pt.Y + 2500.
            x_goc_mc = pt.X
            y_goc_mc = pt.Y + Y1 + Y2 + Y3 + 1500

            ' hach be phot
            mdl_mongdon.HacthHCN(x_mc27, y_mc27, x_mc29, y_mc29, "LA.KHAC", "LA.KHAC", "AR-CONC", False, hatch_bt, x_goc_mc, y_goc_mc)
            hinh_vuong(x_mc27, y_mc27, x_mc29, y_mc29, "LA.KHAC", 0, x_goc_mc, y_goc_mc)

            ' The profile climbs the left face to Hdm, slopes to X1 - Xa at level Hdm + Hcm, steps
            ' across to the column face and climbs it; the right side mirrors this with Xb, and
            ' the last call closes the underside. A zero overhang makes the slope a vertical line
            ' on the footing edge.
            Addline1(x_mc1, y_mc1, x_mc22, y_mc22, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc22, y_mc22, x_mc21, y_mc21, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc21, y_mc21, x_mc20, y_mc20, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc20, y_mc20, x_mc19, y_mc19, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc19, y_mc19, x_mc18, y_mc18, "LA.BT", x_goc_mc, y_goc_mc)
            ' The profile resumes at mc17 rather than mc18, leaving the left edge above level Hdm
            ' + Hcm + Hcom open; the two column tops and the right edge are left open the same
            ' way.
            Addline1(x_mc17, y_mc17, x_mc16, y_mc16, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc16, y_mc16, x_mc15, y_mc15, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc14, y_mc14, x_mc13, y_mc13, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc13, y_mc13, x_mc12, y_mc12, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc12, y_mc12, x_mc11, y_mc11, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc10, y_mc10, x_mc9, y_mc9, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc9, y_mc9, x_mc8, y_mc8, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc7, y_mc7, x_mc6, y_mc6, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc6, y_mc6, x_mc5, y_mc5, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc5, y_mc5, x_mc4, y_mc4, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc4, y_mc4, x_mc3, y_mc3, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc3, y_mc3, x_mc2, y_mc2, "LA.BT", x_goc_mc, y_goc_mc)
            Addline1(x_mc1, y_mc1, x_mc2, y_mc2, "LA.BT", x_goc_mc, y_goc_mc)

            ' coltruycapLE takes the larger overhang of X1 and X5, and it decides how the slab
            ' between the columns is drawn below.
            Dim coltruycapLE As Decimal
            If X1 > X5 Then
                coltruycapLE = X1
            Else
                coltruycapLE = X5
            End If

            Dim x_giua, y_giua, x_gay1, y_gay1, x_gay2, y_gay2 As Decimal
            ' A gap narrower than twice the larger overhang gets a plain rectangle between the
            ' column faces from Hdm + Hcm to Hdm + Hcm + Hcom; with a 300 overhang any X3 under
            ' 600 takes this branch.
            If X3 < 2 * coltruycapLE Then
                hinh_vuong(x_mc26, y_mc26, x_mc24, y_mc24, "LA.BT", 0, x_goc_mc, y_goc_mc)
            ElseIf X3 = 2 * coltruycapLE Then
                x_giua = x_mc26 + X3 / 2
                y_giua = y_mc22
                Addline1(x_mc23, y_mc23, x_mc26, y_mc26, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc26, y_mc26, x_mc25, y_mc25, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc25, y_mc25, x_mc24, y_mc24, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc24, y_mc24, x_mc24 - 50, y_mc24, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc24 - 50, y_mc24, x_giua, y_giua, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_giua, y_giua, x_mc23 + 50, y_mc23, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc23 + 50, y_mc23, x_mc23, y_mc23, "LA.BT", x_goc_mc, y_goc_mc)
            ElseIf X1 = 0 Then
                hinh_vuong(x_mc26, y_mc26, x_mc24, y_mc24, "LA.BT", 0, x_goc_mc, y_goc_mc)
            ElseIf X5 = 0 Then
                hinh_vuong(x_mc26, y_mc26, x_mc24, y_mc24, "LA.BT", 0, x_goc_mc, y_goc_mc)
            Else
                ' Otherwise the valley floor on level Hdm runs from X1 + X2 + X1 to X1 + X2 + X3 -
                ' X5, so the left slope spans X1 - 50 and the right one X5 - 50; with 300, 400,
                ' 1200, 400, 300 the floor spans 1000 to 1600 and the slopes start at 750 and
                ' 1850.
                x_gay1 = X1 + X2 + X1
                y_gay1 = y_mc22
                x_gay2 = X1 + X2 + X3 - X5
                y_gay2 = y_mc22
                Addline1(x_mc23, y_mc23, x_mc26, y_mc26, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc26, y_mc26, x_mc25, y_mc25, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc25, y_mc25, x_mc24, y_mc24, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc24, y_mc24, x_mc24 - 50, y_mc24, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc24 - 50, y_mc24, x_gay2, y_gay2, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_gay2, y_gay2, x_gay1, y_gay1, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_gay1, y_gay1, x_mc23 + 50, y_mc23, "LA.BT", x_goc_mc, y_goc_mc)
                Addline1(x_mc23 + 50, y_mc23, x_mc23, y_mc23, "LA.BT", x_goc_mc, y_goc_mc)
            End If

            've net cat
            NetCatX(x_mc15, y_mc15, x_mc14, y_mc14, "LA.KHAC", 30, x_goc_mc, y_goc_mc)
            NetCatX(x_mc11, y_mc11, x_mc10, y_mc10, "LA.KHAC", 30, x_goc_mc, y_goc_mc)
            NetCatY(x_mc18, y_mc18, x_mc17, y_mc17, "LA.KHAC", 30, x_goc_mc, y_goc_mc)
            NetCatY(x_mc7, y_mc7, x_mc8, y_mc8, "LA.KHAC", 30, x_goc_mc, y_goc_mc)

            'thep day mong
            If thep_duoi_x.Checked = False Then
                AddPL4(x_mc1 + 70, y_mc1 + 60, x_mc1 + 30, y_mc1 + 30, x_mc2 - 30, y_mc2 + 30, x_mc2 - 70, y_mc2 + 60, "LA.TC", 0, False, x_goc_mc, y_goc_mc + 30)
                Dim SL_thep_tren_x_A As Decimal
                ' This bar count is for the section drawing, as many as the schedule counts:
                ' total length / bar-2 spacing + 1, rounded.
                SL_thep_tren_x_A = Math.Round((X1 + X2 + X3 + X4 + X5) / a_Y2 + 1, 0)
                Hacth_Array2(x_mc1 + 80, y_mc1 + 45, 15, "LA.TC", "LA.TC", SL_thep_tren_x_A, 0, X1 + X2 + X3 + X4 + X5 - 160, 0, x_goc_mc, y_goc_mc)
                KHT_duoi_phai_1(x_mc1 + 80, y_mc1 + 45, 0, "LA.DIM", caochu, str_x1, "1", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
                KHT_tren_trai_1(x_mc2 - 180, y_mc2 + 60, 0, "LA.DIM", caochu, str_y2, "2", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            Else
                AddPL4(x_mc1 + 70, y_mc1 + 60, x_mc1 + 30, y_mc1 + 30, x_mc2 - 30, y_mc2 + 30, x_mc2 - 70, y_mc2 + 60, "LA.TC", 0, False, x_goc_mc, y_goc_mc)
                Dim SL_thep_tren_x_A As Decimal
                SL_thep_tren_x_A = Math.Round((X1 + X2 + X3 + X4 + X5) / a_Y2 + 1, 0)
                Hacth_Array2(x_mc1 + 80, y_mc1 + 45, 15, "LA.TC", "LA.TC", SL_thep_tren_x_A, 0, X1 + X2 + X3 + X4 + X5 - 160, 0, x_goc_mc, y_goc_mc)
                KHT_duoi_phai_1(x_mc1 + 80, y_mc1 + 45, 0, "LA.DIM", caochu, str_x1, "1", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
                KHT_tren_trai_1(x_mc2 - 180, y_mc2 + 30, 0, "LA.DIM", caochu, str_y2, "2", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            End If

            ' Two LA.TC lines span the full section width, 30 below the top edge and 30 above
            ' level Hdm + Hcm + Hcom.
            Addline1(x_mc17, y_mc17 - 30, x_mc8, y_mc8 - 30, "LA.TC", x_goc_mc, y_goc_mc)
            Addline1(x_mc18, y_mc18 + 30, x_mc7, y_mc7 + 30, "LA.TC", x_goc_mc, y_goc_mc)

            ' duong vach kich thuoc
            mdlMongBang.AddDimBEPHOT(x_mc28, y_mc28 - 100, x_mc1, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc1, y_mc28 - 100, x_mc20, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc20, y_mc28 - 100, x_mc23, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc23, y_mc28 - 100, x_mc24, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc24, y_mc28 - 100, x_mc5, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc5, y_mc28 - 100, x_mc3, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc3, y_mc28 - 100, x_mc29, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim, 0, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28, y_mc28 - 100, x_mc29, y_mc28 - 100, 0, y_mc28 - 100 - kc2dim - 200, 0, x_goc_mc, y_goc_mc)

            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc28, x_mc27 - 100, y_mc27, x_mc27 - 100 - kc2dim, 0, 90, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc27, x_mc27 - 100, y_mc22, x_mc27 - 100 - kc2dim, 0, 90, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc22, x_mc27 - 100, y_mc21, x_mc27 - 100 - kc2dim, 0, 90, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc21, x_mc27 - 100, y_mc18, x_mc27 - 100 - kc2dim, 0, 90, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc18, x_mc27 - 100, y_mc17, x_mc27 - 100 - kc2dim, 0, 90, x_goc_mc, y_goc_mc)
            mdlMongBang.AddDimBEPHOT(x_mc28 - 100, y_mc28, x_mc27 - 100, y_mc17, x_mc27 - 100 - kc2dim - 200, 0, 90, x_goc_mc, y_goc_mc)

            'thep doc cot 1
            Dim x_c1_1, y_c1_1, x_c1_2, y_c1_2, x_c1_3, y_c1_3, x_c1_4, y_c1_4, x_c1_5, y_c1_5, y_c1_5b, x_c1_6, y_c1_6, y_c1_6b As Decimal
            Dim x_c1_7, y_c1_7, x_c1_8, y_c1_8, x_c1_9, y_c1_9, x_c1_10, y_c1_10, x_c1_11, y_c1_11, x_c1_12, y_c1_12 As Decimal
            ' Each column bar takes six points: a foot tip 210 outside the face at level 90, a
            ' foot end 250 outside at 60, a corner on the face at 60, and the leg 50 inside the
            ' face from 110 up to Neo_thep times the diameter above the top. The last point is 45
            ' further in and 50 lower. With Neo_thep = 30 and DK_Thep3 = 16 the leg ends 480 above
            ' the top; points 7..12 mirror this about the right face x_mc23.
            x_c1_1 = x_mc20 - 210 : y_c1_1 = y_mc1 + 90
            x_c1_2 = x_mc20 - 250 : y_c1_2 = y_mc1 + 60
            x_c1_3 = x_mc20 : y_c1_3 = y_mc1 + 60
            x_c1_4 = x_mc20 + 50 : y_c1_4 = y_mc1 + 110
            x_c1_5 = x_mc20 + 50 : y_c1_5 = y_mc16 + Neo_thep * DK_Thep3
            ' The b variants double the anchorage height, 960 in the same example, and only the
            ' arrayed intermediate bars use them.
            y_c1_5b = y_mc16 + 2 * Neo_thep * DK_Thep3
            x_c1_6 = x_mc20 + 50 + 45 : y_c1_6 = y_mc16 + Neo_thep * DK_Thep3 - 50
            y_c1_6b = y_mc16 + 2 * Neo_thep * DK_Thep3 - 50
            x_c1_7 = x_mc23 + 210 : y_c1_7 = y_mc1 + 90
            x_c1_8 = x_mc23 + 250 : y_c1_8 = y_mc1 + 60
            x_c1_9 = x_mc23 : y_c1_9 = y_mc1 + 60
            x_c1_10 = x_mc23 - 50 : y_c1_10 = y_mc1 + 110
            x_c1_11 = x_mc23 - 50 : y_c1_11 = y_mc16 + Neo_thep * DK_Thep3
            x_c1_12 = x_mc23 - 50 - 45 : y_c1_12 = y_mc16 + Neo_thep * DK_Thep3 - 50
            ' With no left overhang the left bar is drawn from the right bar's points moved by 100
            ' - X2, so its foot points into the footing while its leg lands at X1 + X2 - 50 - X2 +
            ' 100 = X1 + 50, where the normal left leg would be; this mirrored shape goes with the
            ' negated constant.
            If X1 = 0 Then
                Ve_Thep_Doc_Co_Cot1(x_c1_7 - X2 + 100, y_c1_7, x_c1_8 - X2 + 100, y_c1_8, x_c1_9 - X2 + 100, y_c1_9, x_c1_10 - X2 + 100, y_c1_10, x_c1_11 - X2 + 100, y_c1_11, x_c1_12 - X2 + 100, y_c1_12, "LA.TC", 0, -0.41421123542850447, x_goc_mc, y_goc_mc)
            Else
                Ve_Thep_Doc_Co_Cot1(x_c1_1, y_c1_1, x_c1_2, y_c1_2, x_c1_3, y_c1_3, x_c1_4, y_c1_4, x_c1_5, y_c1_5, x_c1_6, y_c1_6, "LA.TC", 0, 0.41421123542850447, x_goc_mc, y_goc_mc)
            End If
            ' Column 1's right bar is drawn from points 7..12 in every case.
            Ve_Thep_Doc_Co_Cot1(x_c1_7, y_c1_7, x_c1_8, y_c1_8, x_c1_9, y_c1_9, x_c1_10, y_c1_10, x_c1_11, y_c1_11, x_c1_12, y_c1_12, "LA.TC", 0, -0.41421123542850447, x_goc_mc, y_goc_mc)

            Dim SL_thep As Integer
            ' SL_thep is the step between intermediate bars: (X2 - 100) over half the total count
            ' less one, converted to Integer, so X2 = 400 with 4 + 4 bars gives 300 / 3 = 100. A
            ' total of 2 makes the divisor zero; the conversion error is then skipped and SL_thep
            ' stays 0.
            SL_thep = (X2 - 100) / ((SL_Cx3 + SL_Cy3) / 2 - 1)
            If X1 = 0 Then
                ' When X1 = 0 the array starts at the right bar with a negative step, otherwise at
                ' the left bar with a positive one, and both pass half the total count less one.
                Ve_Thep_Doc_Co_Cot_AR11(x_c1_7, y_c1_1, x_c1_8, y_c1_2, x_c1_9, y_c1_3, x_c1_10, y_c1_4, x_c1_11, y_c1_5b, x_c1_12, y_c1_6b, "LA.TC", 0, -0.41421123542850447, (SL_Cx3 + SL_Cy3) / 2 - 1, -SL_thep, x_goc_mc, y_goc_mc)
            Else
                Ve_Thep_Doc_Co_Cot_AR11(x_c1_1, y_c1_1, x_c1_2, y_c1_2, x_c1_3, y_c1_3, x_c1_4, y_c1_4, x_c1_5, y_c1_5b, x_c1_6, y_c1_6b, "LA.TC", 0, 0.41421123542850447, (SL_Cx3 + SL_Cy3) / 2 - 1, SL_thep, x_goc_mc, y_goc_mc)
            End If

            'thep doc cot 2
            Dim x_c2_1, y_c2_1, x_c2_2, y_c2_2, x_c2_3, y_c2_3, x_c2_4, y_c2_4, x_c2_5, y_c2_5, y_c2_5b, x_c2_6, y_c2_6, y_c2_6b As Decimal
            Dim x_c2_7, y_c2_7, x_c2_8, y_c2_8, x_c2_9, y_c2_9, x_c2_10, y_c2_10, x_c2_11, y_c2_11, x_c2_12, y_c2_12 As Decimal
            ' Column 2 builds the same point set around its left face x_mc24 and its right face
            ' x_mc5, with DK_Thep5 setting the anchorage.
            x_c2_1 = x_mc24 - 210 : y_c2_1 = y_mc1 + 90
            x_c2_2 = x_mc24 - 250 : y_c2_2 = y_mc1 + 60
            x_c2_3 = x_mc24 : y_c2_3 = y_mc1 + 60
            x_c2_4 = x_mc24 + 50 : y_c2_4 = y_mc1 + 110
            x_c2_5 = x_mc24 + 50 : y_c2_5 = y_mc16 + Neo_thep * DK_Thep5
            y_c2_5b = y_mc16 + 2 * Neo_thep * DK_Thep5
            x_c2_6 = x_mc24 + 50 + 45 : y_c2_6 = y_mc16 + Neo_thep * DK_Thep5 - 50
            y_c2_6b = y_mc16 + 2 * Neo_thep * DK_Thep5 - 50
            x_c2_7 = x_mc5 + 210 : y_c2_7 = y_mc1 + 90
            x_c2_8 = x_mc5 + 250 : y_c2_8 = y_mc1 + 60
            x_c2_9 = x_mc5 : y_c2_9 = y_mc1 + 60
            x_c2_10 = x_mc5 - 50 : y_c2_10 = y_mc1 + 110
            x_c2_11 = x_mc5 - 50 : y_c2_11 = y_mc16 + Neo_thep * DK_Thep5
            x_c2_12 = x_mc5 - 50 - 45 : y_c2_12 = y_mc16 + Neo_thep * DK_Thep5 - 50
            ' Column 2's left bar is drawn normally in every case. Only the right bar switches on
            ' X5 = 0, taking the left bar's points moved by X4 - 100 so its leg lands at X1 + X2 +
            ' X3 + X4 - 50.
            Ve_Thep_Doc_Co_Cot1(x_c2_1, y_c2_1, x_c2_2, y_c2_2, x_c2_3, y_c2_3, x_c2_4, y_c2_4, x_c2_5, y_c2_5, x_c2_6, y_c2_6, "LA.TC", 0, 0.41421123542850447, x_goc_mc, y_goc_mc)
            If X5 = 0 Then
                Ve_Thep_Doc_Co_Cot1(x_c2_1 + X4 - 100, y_c2_1, x_c2_2 + X4 - 100, y_c2_2, x_c2_3 + X4 - 100, y_c2_3, x_c2_4 + X4 - 100, y_c2_4, x_c2_5 + X4 - 100, y_c2_5, x_c2_6 + X4 - 100, y_c2_6, "LA.TC", 0, 0.41421123542850447, x_goc_mc, y_goc_mc)
            Else
                Ve_Thep_Doc_Co_Cot1(x_c2_7, y_c2_7, x_c2_8, y_c2_8, x_c2_9, y_c2_9, x_c2_10, y_c2_10, x_c2_11, y_c2_11, x_c2_12, y_c2_12, "LA.TC", 0, -0.41421123542850447, x_goc_mc, y_goc_mc)
            End If
            Dim SL_thep_cot2 As Integer
            ' Column 2's array starts at the left bar with a positive step whatever X5 is, using
            ' (X4 - 100) over half its total count less one.
            SL_thep_cot2 = (X4 - 100) / ((SL_Cx5 + SL_Cy5) / 2 - 1)
            Ve_Thep_Doc_Co_Cot_AR11(x_c2_1, y_c2_1, x_c2_2, y_c2_2, x_c2_3, y_c2_3, x_c2_4, y_c2_4, x_c2_5, y_c2_5b, x_c2_6, y_c2_6b, "LA.TC", 0, 0.41421123542850447, (SL_Cx5 + SL_Cy5) / 2 - 1, SL_thep_cot2, x_goc_mc, y_goc_mc)

            'thep dai cot 1
            Dim so_nhanh_dai4 As Integer
            ' so_nhanh_dai4 is the footing height plus mark 4's anchorage over a4, converted to
            ' Integer: 1800 + 30 × 8 = 2040 with a4 = 200 gives 10. Ve_Line_Ar gets absolute
            ' coordinates with zero offsets, running between the two vertical legs at level 110.
            so_nhanh_dai4 = (Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep4) / a4
            Ve_Line_Ar(x_goc_mc + x_c1_4, y_goc_mc + y_c1_4, x_goc_mc + x_c1_10, y_goc_mc + y_c1_10, "LA.TD", 0, 0, so_nhanh_dai4, a4)
            Dim n_dai4 As Integer
            ' The step is a4 converted to Integer. When that is zero the leaders are skipped.
            ' One leader runs from each stirrup level (110 + n) to the label.
            If CInt(a4) <> 0 Then
                ' An Integer For loop converts its limit and step to Integer; with a4 = 200 and a
                ' limit of 2040, n takes 0, 200 … 2000, so eleven leaders are drawn.
                For n_dai4 = 0 To Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep4 Step a4
                    AddLeader(x_mc23 - 120, 110 + n_dai4, x_mc23 - 120, y_mc23 + 190, x_mc23 + 300, y_mc23 + 190, "LA.DIM", x_goc_mc, y_goc_mc)
                Next
            End If
            ' Mark 4's text hangs off the leader corner 190 above level Hdm + Hcm. Mark 3 is
            ' labelled 350 above that level, with a leader from the right bar's leg across to the
            ' left bar's leg and 350 past it.
            KyHieuR(x_mc23 - 120, 110, x_mc23 - 120, y_mc23 + 190, x_mc23 + 300, y_mc23 + 190, "LA.DIM", caochu, str_thep4, "4", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            KyHieuL(x_mc20 + 50, y_mc20 + 350, x_mc20 + 50, y_mc20 + 350, x_mc20 - 300, y_mc20 + 350, "LA.DIM", caochu, str_thep3, "3", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            AddLeader(x_mc23 - 50, y_mc20 + 350, x_mc20 + 50, y_mc20 + 350, x_mc20 - 300, y_mc20 + 350, "LA.DIM", x_goc_mc, y_goc_mc)

            'thep dai cot 2
            Dim so_nhanh_dai6 As Integer
            ' Column 2 follows the same stirrup count and leader rules with DK_Thep6 and a6,
            ' labelling marks 6 and 5.
            so_nhanh_dai6 = (Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep6) / a6
            Ve_Line_Ar(x_goc_mc + x_c2_4, y_goc_mc + y_c2_4, x_goc_mc + x_c2_10, y_goc_mc + y_c2_10, "LA.TD", 0, 0, so_nhanh_dai6, a6)
            Dim n_dai6 As Integer
            ' The same rule applies to a6.
            If CInt(a6) <> 0 Then
                For n_dai6 = 0 To Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep6 Step a6
                    AddLeader(x_mc5 - 120, 110 + n_dai6, x_mc5 - 120, y_mc5 + 190, x_mc5 + 300, y_mc5 + 190, "LA.DIM", x_goc_mc, y_goc_mc)
                Next
            End If
            KyHieuR(x_mc5 - 120, 110, x_mc5 - 120, y_mc5 + 190, x_mc5 + 300, y_mc5 + 190, "LA.DIM", caochu, str_thep6, "6", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            KyHieuL(x_mc24 + 50, y_mc20 + 350, x_mc24 + 50, y_mc20 + 350, x_mc24 - 300, y_mc20 + 350, "LA.DIM", caochu, str_thep5, "5", caochu, 0.7, "LA.TEXT", x_goc_mc, y_goc_mc)
            AddLeader(x_mc5 - 50, y_mc20 + 350, x_mc24 + 50, y_mc20 + 350, x_mc24 - 300, y_mc20 + 350, "LA.DIM", x_goc_mc, y_goc_mc)
            '-----------------------------------------------------------------------------

            NewProject("CAODO", "Data\Template.dwg")
            Insert_Block1(chieu_day, Hdm + Hcm + Hcom + Hg, "CAODO", x_goc_mc, y_goc_mc)
            AddTextok(chieu_day + 107, Hdm + Hcm + Hcom + Hg + 62, "%%p0.00", caochu, "LA.TEXT", 0.7, 0, x_goc_mc, y_goc_mc)
            Insert_Block1(chieu_day, 0, "CAODO", x_goc_mc, y_goc_mc)
            AddTextok(chieu_day + 107, 62, "-" & CStr((Hdm + Hcm + Hcom + Hg) / 1000), caochu, "LA.TEXT", 0.7, 0, x_goc_mc, y_goc_mc)
            'CHU THICH
            AddTextok(980, -900, "%%UMẶT CẮT A-A", caochu + 30, "LA.TEXT", 0.7, 0, x_goc_mc, y_goc_mc)

            '        ************THONG KE+BANG VAT LIEU+++++++++++++++++++++++++++++++++++++++++++
            Dim x_tieude, y_tieude As Decimal
            ' The schedule sits 1500 right of the footing's right edge and 450 above the section
            ' origin, with the header block at local (-150, 440).
            x_tieude = x_goc_mc + chieu_day + 1500
            y_tieude = y_goc_mc + 450
            've khung thong ke
            NewProject("TIEUDE.BTKD", "Data\Template.dwg")
            Insert_Block1(-150, 440, "TIEUDE.BTKD", x_tieude, y_tieude)
            Dim so_hang As Decimal
            ' so_hang = 6 rows of 90. Vertical rules run from 90 down to -450, and row separators
            ' at 0, -90 … -360 cross the 0–100 and 705–1740 columns only, leaving -150–0 and
            ' 100–705 undivided. One rule closes the bottom at -450.
            so_hang = 6

            Addline1(-150, 90, -150, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(0, 90, 0, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(100, 90, 100, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(705, 90, 705, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(830, 90, 830, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(1050, 90, 1050, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(1175, 90, 1175, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(1300, 90, 1300, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(1520, 90, 1520, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)
            Addline1(1740, 90, 1740, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)

            Dim i As Decimal
            For i = 0 To so_hang - 2
                Addline1(0, -90 * i, 100, -90 * i, "LA.BT", x_tieude, y_tieude)
                Addline1(705, -90 * i, 1740, -90 * i, "LA.BT", x_tieude, y_tieude)
            Next
            Addline1(-150, -90 * (so_hang - 1), 1740, -90 * (so_hang - 1), "LA.BT", x_tieude, y_tieude)

            'trong luong thep tren 1 mm chieu dai, 1 mm2 duong kinh binh phuong
            Dim he_so_trong_luong As Decimal
            he_so_trong_luong = 0.00000616537558266997D
            Dim sl_mong As Decimal
            ' sl_mong is the number of footings. It is printed rotated 90 degrees beside the
            ' schedule and passed to each row, while the weights stored at the end are for a
            ' single footing.
            sl_mong = txt_sl_mong.Text
            AddTextok(-60, -210, "MÓNG ĐÔI (SL: " & sl_mong & ")", 25, "LA.TEXT", 0.7, 90, x_tieude, y_tieude)

            'bang thep
            'ROW1
            Dim dai_mong, gia_tri_x1, khoang_ket_thuc_thep, sl_thep_SD_bang_Y As Decimal
            ' Row 1 bars run along the length less cover at both ends and are counted across the
            ' width: 2600 - 2 × 25 = 2550 long, and 1000 / 150 + 1 = 7.67 rounds to 8. Math.Round
            ' on a Double rounds halves to even, so 6.5 gives 6 and 7.5 gives 8.
            dai_mong = chieu_day - 2 * a
            gia_tri_x1 = FaX1
            khoang_ket_thuc_thep = dai_mong
            sl_thep_SD_bang_Y = Math.Round(chieu_rong / a_X1 + 1, 0)
            Add_TK_Type1_Ex_MD(x_tieude, y_tieude, 1, khoang_ket_thuc_thep, gia_tri_x1, sl_thep_SD_bang_Y, sl_mong)

            'ROW2
            Dim dai_mong_2, gia_tri_x2, khoang_ket_thuc_thep_2, sl_thep_SD_bang_Y_2 As Decimal
            ' Row 2 swaps the axes: bars span the width less cover and are counted along the
            ' length at spacing a_Y2, the same count the section drew.
            dai_mong_2 = chieu_rong - 2 * a
            gia_tri_x2 = FaY2
            khoang_ket_thuc_thep_2 = dai_mong_2
            sl_thep_SD_bang_Y_2 = Math.Round(chieu_day / a_Y2 + 1, 0)
            Add_TK_Type1_Ex_MD(x_tieude, y_tieude - 90, 2, khoang_ket_thuc_thep_2, gia_tri_x2, sl_thep_SD_bang_Y_2, sl_mong)

            'ROW3
            Dim dai_thep_3, duong_kinh_3, tong_dai_3, sl_thep_3, sl_tong_3 As Decimal
            ' Mark 3 length is the footing height plus anchorage less one cover, 1800 + 480 - 25 =
            ' 2255 with the values above, and tong_dai_3 adds thep_chan_Cot for the weight total.
            dai_thep_3 = Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep3 - a
            duong_kinh_3 = DK_Thep3
            tong_dai_3 = dai_thep_3 + thep_chan_Cot
            sl_thep_3 = SL_Cx3 + SL_Cy3
            sl_tong_3 = sl_thep_3 * sl_mong
            Add_TK_Type5_Ex_MD(x_tieude, y_tieude - 180, 3, thep_chan_Cot, dai_thep_3, duong_kinh_3, sl_thep_3, sl_mong)

            'ROW4 thep dai cot 1
            Dim dai_dai_4, rong_dai_4, moc_dai_4, duong_kinh_4, chu_vi_dai_4, sl_dai_4, sl_tong_4 As Decimal
            ' The stirrup perimeter is twice the column sides less two covers, plus two 60 hooks:
            ' 400 by 400 with a = 25 gives (350 + 350) × 2 + 120 = 1520. The count leaves out
            ' anchorage: (1800 - 25 - 100) / 200 = 8.375 rounds to 8, plus 1 gives 9.
            dai_dai_4 = X2 - 2 * a
            rong_dai_4 = Y2 - 2 * a
            moc_dai_4 = 60
            duong_kinh_4 = DK_Thep4
            chu_vi_dai_4 = (dai_dai_4 + rong_dai_4) * 2 + moc_dai_4 * 2
            sl_dai_4 = Math.Round((Hdm + Hcm + Hcom + Hg - a - 100) / a4, 0) + 1
            sl_tong_4 = sl_dai_4 * sl_mong
            Add_TK_Type13_Ex_MD(x_tieude, y_tieude - 270, 4, dai_dai_4, rong_dai_4, moc_dai_4, duong_kinh_4, sl_dai_4, sl_mong)

            'ROW5
            Dim dai_thep_5, duong_kinh_5, tong_dai_5, sl_thep_5, sl_tong_5 As Decimal
            dai_thep_5 = Hdm + Hcm + Hcom + Hg + Neo_thep * DK_Thep5 - a
            duong_kinh_5 = DK_Thep5
            tong_dai_5 = dai_thep_5 + thep_chan_Cot
            sl_thep_5 = SL_Cx5 + SL_Cy5
            sl_tong_5 = sl_thep_5 * sl_mong
            Add_TK_Type5_Ex_MD(x_tieude, y_tieude - 360, 5, thep_chan_Cot, dai_thep_5, duong_kinh_5, sl_thep_5, sl_mong)

            'ROW6 thep dai cot 2
            Dim dai_dai_6, rong_dai_6, moc_dai_6, duong_kinh_6, chu_vi_dai_6, sl_dai_6, sl_tong_6 As Decimal
            ' Mark 6 takes column 2's length X4 with the shared depth Y2.
            dai_dai_6 = X4 - 2 * a
            rong_dai_6 = Y2 - 2 * a
            moc_dai_6 = 60
            duong_kinh_6 = DK_Thep6
            chu_vi_dai_6 = (dai_dai_6 + rong_dai_6) * 2 + moc_dai_6 * 2
            sl_dai_6 = Math.Round((Hdm + Hcm + Hcom + Hg - a - 100) / a6, 0) + 1
            sl_tong_6 = sl_dai_6 * sl_mong
            Add_TK_Type13_Ex_MD(x_tieude, y_tieude - 450, 6, dai_dai_6, rong_dai_6, moc_dai_6, duong_kinh_6, sl_dai_6, sl_mong)

            ' mat bang mong ben canh bang thong ke
            Dim x_mb2 As Double
            ' A second plan is drawn under the schedule at x_mb2 with the margin, neck, columns
            ' and corner lines, but no footing outline, dimensions or bars; the polyline created
            ' next supplies the outline.
            x_mb2 = pt.X + chieu_day + 1500
            hinh_vuong(x_bt1, y_bt1, x_bt3, y_bt3, "LA.KHAC", 0, x_mb2, pt.Y)
            hinh_vuong(x1_phi_cx_by, y1_phi_cx_by, x3_phi_cx_by, y3_phi_cx_by, "LA.KHAC", 0, x_mb2, pt.Y)
            hinh_vuong(x_cot1_1, y_cot1_1, x_cot1_3, y_cot1_3, "LA.BT", 0, x_mb2, pt.Y)
            hinh_vuong(x_cot2_1, y_cot2_1, x_cot2_3, y_cot2_3, "LA.BT", 0, x_mb2, pt.Y)
            Addline1(X_A, Y_A, x1_phi_cx_by, y1_phi_cx_by, "LA.KHAC", x_mb2, pt.Y)
            Addline1(X_D, Y_D, x4_phi_cx_by, y4_phi_cx_by, "LA.KHAC", x_mb2, pt.Y)
            Addline1(X_B, Y_B, x2_phi_cx_by, y2_phi_cx_by, "LA.KHAC", x_mb2, pt.Y)
            Addline1(X_C, Y_C, x3_phi_cx_by, y3_phi_cx_by, "LA.KHAC", x_mb2, pt.Y)

            ' duong norlazo mong gan du lieu
            Dim acPoly As Polyline = New Polyline()
            If acPoly Is Nothing Then Return
            ' This transaction covers only the outline polyline and its extended data: it opens
            ' the current space for write and commits once both are in place.
            Dim acDb As Database = HostApplicationServices.WorkingDatabase
            Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
                Dim acBtr As BlockTableRecord = TryCast(acTrans.GetObject(acDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' The vertices are A, B, C and D shifted to x_mb2 and pt's Y, and they are closed
                ' into the footing rectangle, so it sits on the second plan drawn just above.
                acPoly.AddVertexAt(0, New Point2d(X_A + x_mb2, Y_A + pt.Y), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(X_B + x_mb2, Y_B + pt.Y), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(X_C + x_mb2, Y_C + pt.Y), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(X_D + x_mb2, Y_D + pt.Y), 0, 0, 0)
                acPoly.Closed = True
                acBtr.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' dai_cot adds both column lengths, and rong_cot is the shared column depth; both
                ' go into the extended data.
                Dim dai_cot As Double = X2 + X4
                Dim rong_cot As Double = Y2
                ' Each weight is one footing's row length times its count, times the coefficient
                ' and the diameter squared, rounded to 2 decimals; row 4 is 1520 × 9 = 13680 times
                ' the coefficient and 8 squared.
                Dim tk_sl_1 As Decimal = sl_thep_SD_bang_Y * 1
                Dim tk_dai_1 As Decimal = khoang_ket_thuc_thep * tk_sl_1
                Dim tk_kl_1 As Decimal = Math.Round(tk_dai_1 * he_so_trong_luong * gia_tri_x1 ^ 2, 2)
                Dim tk_sl_2 As Decimal = sl_thep_SD_bang_Y_2 * 1
                Dim tk_dai_2 As Decimal = khoang_ket_thuc_thep_2 * tk_sl_2
                Dim tk_kl_2 As Decimal = Math.Round(tk_dai_2 * he_so_trong_luong * gia_tri_x2 ^ 2, 2)
                Dim tk_sl_3 As Decimal = sl_thep_3 * 1
                Dim tk_dai_3 As Decimal = tong_dai_3 * tk_sl_3
                Dim tk_kl_3 As Decimal = Math.Round(tk_dai_3 * he_so_trong_luong * duong_kinh_3 ^ 2, 2)
                Dim tk_sl_4 As Decimal = sl_dai_4 * 1
                Dim tk_dai_4 As Decimal = chu_vi_dai_4 * tk_sl_4
                Dim tk_kl_4 As Decimal = Math.Round(tk_dai_4 * he_so_trong_luong * duong_kinh_4 ^ 2, 2)
                Dim tk_sl_5 As Decimal = sl_thep_5 * 1
                Dim tk_dai_5 As Decimal = tong_dai_5 * tk_sl_5
                Dim tk_kl_5 As Decimal = Math.Round(tk_dai_5 * he_so_trong_luong * duong_kinh_5 ^ 2, 2)
                Dim tk_sl_6 As Decimal = sl_dai_6 * 1
                Dim tk_dai_6 As Decimal = chu_vi_dai_6 * tk_sl_6
                Dim tk_kl_6 As Decimal = Math.Round(tk_dai_6 * he_so_trong_luong * duong_kinh_6 ^ 2, 2)
                ' tong_kl is the sum of the six rounded row weights for one footing.
                Dim tong_kl As Double = tk_kl_1 + tk_kl_2 + tk_kl_3 + tk_kl_4 + tk_kl_5 + tk_kl_6
                ' The values are written under APP_XDATA_MONG_DON_MB by position: btl, length,
                ' width, Hdm, Hcm, Hcom, summed column length, column depth, total weight. They
                ' are read back in that same order.
                Xdatas.AddXdata(acPoly, APP_XDATA_MONG_DON_MB, New Object() {btl, chieu_day, chieu_rong, Hdm, Hcm, Hcom, dai_cot, rong_cot, tong_kl})
                acTrans.Commit()
            End Using
        End If
    End Sub
End Class
