Imports Autodesk.AutoCAD.Geometry

Module molDrawLT
    Public Sub Draw_LanhTo_LT(P1 As Point3d, P2 As Point3d, Type_ID As Integer, B As Integer, L1 As Integer, T As Integer)
        Dim L As Integer = (molFuncLT.Return_Khoang_Cach_LT(P1.X, P1.Y, P2.X, P2.Y))
        Dim Lth As Integer = L + 2 * SYS_Work_Log_LT.Config_Lke
        ' Fields are "^"-separated in the fixed order Type_ID, L, Lth, B, L1, T. Readers of this
        ' XData depend on that order.
        Dim strData As String = Type_ID & "^" & L & "^" & Lth & "^" & B & "^" & L1 & "^" & T
        Dim xP1 As Decimal = P1.X
        Dim yP1 As Decimal = P1.Y
        Dim xP2 As Decimal = P2.X
        Dim yP2 As Decimal = P2.Y
        Dim Alpha As Decimal = Math.Atan2(yP2 - yP1, xP2 - xP1)

        Dim Distan As Decimal = SYS_Work_Log_LT.Config_Lke
        ' Each end is pushed outward by Config_Lke along the P1-to-P2 direction, so the polyline
        ' length matches Lth. For example, L 1200 and Config_Lke 200 give 1600. When P1 equals P2,
        ' Atan2(0, 0) is 0 and the extension runs along +X.
        xP1 = xP1 - Distan * Math.Cos(Alpha)
        yP1 = yP1 - Distan * Math.Sin(Alpha)
        xP2 = xP2 + Distan * Math.Cos(Alpha)
        yP2 = yP2 + Distan * Math.Sin(Alpha)

        Dim Data As ArrayList = New ArrayList
        Data.Add(New Point2d(CDbl(xP1), CDbl(yP1)))
        Data.Add(New Point2d(CDbl(xP2), CDbl(yP2)))
        Add_PLine_LT_with_XData(Data, "LA.KHAC", strData)
    End Sub
    'Ve mat cat...
    Public Sub Draw_Element_Section_LT(insPoint As Point3d)
        Dim Xo As Decimal = insPoint.X
        Dim Yo As Decimal = insPoint.Y
        Dim totalElement As Integer = Data_Element_Num
        ' Elements are indexed from 1. Type_ID 1 gets the rectangular section and every other type
        ' the L-shaped one.
        For k As Integer = 1 To totalElement
            If Data_Element_List(k).Type_ID = 1 Then 'Neu la Dam dai
                Draw_Section_LanhTo_Ex(Xo, Yo, k)
            Else 'Neu la Dam vuong , thi ve vuong
                Draw_Section_O_Vang_Ex(Xo, Yo, k)
            End If
            ' Sections stack 1500 apart, so a section plus its text below must fit in that pitch.
            Yo = Yo - 1500
        Next

    End Sub
    Public Sub Draw_Section_LanhTo_Ex(Xo As Decimal, Yo As Decimal, Ele_ID As Integer)
        Dim Ele_Info As STR_ELEMENT_INFO_LT = Data_Element_List(Ele_ID)
        Dim N As Integer = Ele_Info.WGet_Bar_Num_LT()
        Dim B As Integer = Ele_Info.WGet_Fi_LT()
        Dim H As Integer = Ele_Info.WGet_H_LT()
        Dim Bk As Integer = Ele_Info.Kichthuoc_B
        Dim Lth As Integer = Ele_Info.Kichthuoc_Lth
        Dim L1 As Integer = Ele_Info.Kichthuoc_L1
        Dim T As Integer = Ele_Info.Kichthuoc_T

        Dim TextW_Smal As Decimal = (SYS_Draw_Scale_LT * SYS_Text_Height_LT)
        Dim TextW As Decimal = (SYS_Draw_Scale_LT * SYS_Text_Height_LT_BIG)
        Dim Ao1 As Integer = SYS_Ao1 'Khoang cach 2 dau cot thep
        Dim Ao2 As Integer = SYS_Ao2 'Ao2 khoang cach cot thep den mep be tong

        Dim DoanCong_View As Integer = Ao1
        ' Narrow sections pull the bars to 10 from the edge instead of Ao1.
        If Bk < 150 Then DoanCong_View = 10

        'Ve khung be tong
        Dim Xo_View As Decimal = Xo - 350

        Add_Rectangule_LT(Xo, Yo - H, Bk, H, "LA.BT")
        'Ve kich thuoc Dim
        Add_DimX_LT(Xo, (Xo + Bk), (Yo - H) - 100, -200)
        Add_DimY_LT(Xo + Bk + 50, Yo, Yo - H, 200)

        'Ve chu ghi
        Add_Text_M_BIGText_LT(CDbl(Xo) + (Bk / 2), (Yo - H) - 300 - (2 * TextW), Ele_Info.WGet_Label_LT())
        Add_Text_M_SMText_LT(CDbl(Xo) + (Bk / 2), ((Yo - H) - 300 - (2 * TextW)) - (2 * TextW_Smal), "(L = " & Ele_Info.Kichthuoc_Lth & ")")

        Draw_Section_TheP_D_LTam_Ex(Xo, Yo, Ele_ID)
    End Sub
    ''' <summary>
    ''' The L-shaped section has a stem Bk wide by H high and a flange L1 long and T thick at the
    ''' top. It is drawn downward from Yo.
    ''' </summary>
    Public Sub Draw_Section_O_Vang_Ex(Xo As Decimal, Yo As Decimal, Ele_ID As Integer)
        Dim Ele_Info As STR_ELEMENT_INFO_LT = Data_Element_List(Ele_ID)
        Dim N As Integer = Ele_Info.WGet_Bar_Num_LT()
        Dim B As Integer = Ele_Info.WGet_Fi_LT()
        Dim H As Integer = Ele_Info.WGet_H_LT()
        Dim Bk As Integer = Ele_Info.Kichthuoc_B
        Dim Lth As Integer = Ele_Info.Kichthuoc_Lth
        Dim L1 As Integer = Ele_Info.Kichthuoc_L1
        Dim T As Integer = Ele_Info.Kichthuoc_T

        Dim TextW_Smal As Decimal = (SYS_Draw_Scale_LT * SYS_Text_Height_LT)
        Dim TextW As Decimal = (SYS_Draw_Scale_LT * SYS_Text_Height_LT_BIG)
        Dim Ao1 As Integer = SYS_Ao1 'Khoang cach 2 dau cot thep
        Dim Ao2 As Integer = SYS_Ao2 'Ao2 khoang cach cot thep den mep be tong

        Dim DoanCong_View As Integer = Ao1
        If Bk < 150 Then DoanCong_View = 10


        'Ve khung be tong
        Dim DData As New ArrayList
        DData.Add(New Point2d(CDbl(Xo), CDbl(Yo)))
        DData.Add(New Point2d(CDbl(Xo), CDbl(Yo - H)))
        DData.Add(New Point2d(CDbl(Xo + Bk), CDbl(Yo - H)))
        DData.Add(New Point2d(CDbl(Xo + Bk), CDbl(Yo - T)))

        DData.Add(New Point2d(CDbl(Xo + Bk + L1), CDbl(Yo - T)))
        DData.Add(New Point2d(CDbl(Xo + Bk + L1), CDbl(Yo)))
        ' The start point is repeated to close the outline.
        DData.Add(New Point2d(CDbl(Xo), CDbl(Yo)))

        Add_PLine_LT(DData, "LA.BT")
        'Ve kich thuoc Dim
        Add_DimX_LT(Xo, (Xo + Bk), (Yo - H) - 100, -200)
        Add_DimX_LT(Xo + Bk, (Xo + Bk + L1), (Yo - H) - 100, -200)
        ' Offsets 150 and 350 keep the T and H dimensions from overlapping.
        Add_DimY_LT(Xo + Bk + L1 + 50, Yo, Yo - T, 150)
        Add_DimY_LT(Xo + Bk + L1 + 50, Yo, Yo - H, 350)

        'Ve chu ghi
        Add_Text_M_BIGText_LT(CDbl(Xo) + (Bk / 2), (Yo - H) - 300 - (2 * TextW), Ele_Info.WGet_Label_LT())
        Add_Text_M_SMText_LT(CDbl(Xo) + (Bk / 2), ((Yo - H) - 300 - (2 * TextW)) - (2 * TextW_Smal), "(L = " & Ele_Info.Kichthuoc_Lth & ")")

        Draw_Section_TheP_D_LTam_Ex(Xo, Yo, Ele_ID)
        'Ve cot thep C8 - Xuyen 2 dau cot thep
        Dim l_bar_ct As Decimal = 5
        DData.Clear()
        DData.Add(New Point2d(CDbl(Xo + DoanCong_View), CDbl(Yo - H)))
        DData.Add(New Point2d(CDbl(Xo + DoanCong_View), CDbl(Yo - Ao1 + l_bar_ct)))
        DData.Add(New Point2d(CDbl(Xo + Bk + L1 - Ao1), CDbl(Yo - Ao1 + l_bar_ct)))
        DData.Add(New Point2d(CDbl(Xo + Bk + L1 - Ao1), CDbl(Yo - T)))

        Add_PLine_LT(DData, "LA.TC")


        ' One stirrup node per full 200 of flange, matching the @200 label, placed leftward from
        ' the flange end. For example, L1 650 gives 3 nodes. L1 below 200 gives none, but the
        ' leaders below are still drawn.
        Dim nNode_Num As Integer = CInt(Int(L1 / 200))
        Dim Xo_Frs As Decimal = Xo + Bk + L1 - Ao1 - Ao2
        Dim Yo_Frs As Decimal = Yo - Ao1 + l_bar_ct - Ao2

        For zz As Integer = 1 To nNode_Num
            Add_SNode_LT(Xo_Frs - (zz - 1) * 200, Yo_Frs) ' Cot dai...
        Next

        'Ve cot thep A6@200
        Dim Yo_Txt_SoThep As Decimal = Yo + (2 * TextW_Smal)
        Dim Xo_Txt_SoThep As Decimal = Xo + Bk + L1 + 350

        Add_Line_LT(Xo_Frs, Yo_Frs, Xo_Frs, Yo_Txt_SoThep, "LA.KHAC")
        Add_Line_LT(Xo_Frs - 200, Yo_Frs, Xo_Frs - 200, Yo_Txt_SoThep, "LA.KHAC")
        Add_Line_LT(Xo_Frs - 200, Yo_Txt_SoThep, Xo_Txt_SoThep, Yo_Txt_SoThep, "LA.KHAC")
        ' Callout numbers 4 and 5 here follow 1 to 3 used in Draw_Section_TheP_D_LTam_Ex, so each
        ' number appears once per section.
        Add_SoThep_LT(Xo_Txt_SoThep + TextW_Smal, Yo_Txt_SoThep, 5)
        Dim S_Text As String = "%%c6" & SYS_A_Symbol_LT & "200"
        Add_Text_R_SMText_LT(CDbl(Xo_Txt_SoThep) - (0.5 * SYS_Draw_Scale_LT), CDbl(Yo_Txt_SoThep) + (0.8 * SYS_Draw_Scale_LT), S_Text)

        Yo_Txt_SoThep = Yo_Txt_SoThep + (2 * TextW_Smal)
        ' Yo_Frs + Ao2 is the level of the horizontal flange bar, Yo - Ao1 + l_bar_ct, so this
        ' leader starts on that bar.
        Add_Line_LT(Xo_Frs - 300, Yo_Frs + Ao2, Xo_Frs - 300, Yo_Txt_SoThep, "LA.KHAC")
        Add_Line_LT(Xo_Frs - 300, Yo_Txt_SoThep, Xo_Txt_SoThep, Yo_Txt_SoThep, "LA.KHAC")
        Add_SoThep_LT(Xo_Txt_SoThep + TextW_Smal, Yo_Txt_SoThep, 4)
        S_Text = "%%c8" & SYS_A_Symbol_LT & "200"
        Add_Text_R_SMText_LT(CDbl(Xo_Txt_SoThep) - (0.5 * SYS_Draw_Scale_LT), CDbl(Yo_Txt_SoThep) + (0.8 * SYS_Draw_Scale_LT), S_Text)
    End Sub

    ''' <summary>
    ''' Draws the longitudinal bars and stirrups in the Bk-wide stem for both section types.
    ''' </summary>
    Public Sub Draw_Section_TheP_D_LTam_Ex(Xo As Decimal, Yo As Decimal, Ele_ID As Integer)
        Dim Ele_Info As STR_ELEMENT_INFO_LT = Data_Element_List(Ele_ID)
        Dim N As Integer = Ele_Info.WGet_Bar_Num_LT()
        Dim B As Integer = Ele_Info.WGet_Fi_LT()
        Dim H As Integer = Ele_Info.WGet_H_LT()
        Dim Bk As Integer = Ele_Info.Kichthuoc_B
        Dim Lth As Integer = Ele_Info.Kichthuoc_Lth
        Dim L1 As Integer = Ele_Info.Kichthuoc_L1
        Dim T As Integer = Ele_Info.Kichthuoc_T

        Dim TextW As Decimal = (SYS_Draw_Scale_LT * SYS_Text_Height_LT)
        Dim Ao1 As Integer = SYS_Ao1 'Khoang cach 2 dau cot thep
        Dim Ao2 As Integer = SYS_Ao2 'Ao2 khoang cach cot thep den mep be tong

        Dim DoanCong_View As Integer = Ao1
        If Bk < 150 Then DoanCong_View = 10

        'Ve khung be tong
        Dim Xo_View As Decimal = Xo - 350

        'Ve cot thep doc
        Dim Xo_L_SBar As Decimal = Xo + DoanCong_View + Ao2 ' 2 diem start left bar be frame
        Dim Xo_R_SBar As Decimal = Xo + Bk - DoanCong_View - Ao2 ' 2 diem start right bar be frame
        Dim S_Space As Decimal = 0  'Space khoang cach the doc

        Dim L_bar As Decimal = 50
        Dim Yo_L_DBar As Decimal = Yo - H + Ao1 + Ao2
        Dim Yo_L_DoanCong_T As Decimal = Yo - Ao1 - Ao2
        Dim Yo_L_end As Decimal = Yo_L_DBar + L_bar
        ' The top-row leader ends at least 125 above the bottom-row leader, at least L_bar above
        ' the top bars, and at least 50 above the section. This keeps the two callouts from
        ' overlapping.
        Dim Yo_R_end As Decimal = Math.Max(Yo_L_end + 125, Yo_L_DoanCong_T + L_bar)
        Yo_R_end = Math.Max(Yo_R_end, Yo + 50) 'Be tung rong thi keo sau xuong
        Dim Yo_L_DBar_left As Decimal = Yo - H - 50
        ' The stirrup callout sits at least 50 below the section and at least 125 below the
        ' bottom-bar leader.
        Yo_L_DBar_left = Math.Min(Yo_L_DBar_left, (Yo_L_end - 125))

        ' Bars are spaced evenly between the two start points. For example, Bk 200, DoanCong_View
        ' 25, Ao2 10 and N 3 give (200 - 50 - 20) / 2 = 65. N = 1 keeps S_Space at 0, so the
        ' single bar sits at the left start point.
        If N > 1 Then S_Space = (Bk - (2 * DoanCong_View) - (2 * Ao2)) / (N - 1)
        For k As Integer = 1 To N
            Dim Sk As Decimal = Xo_L_SBar + ((k - 1) * S_Space)
            Add_SNode_LT(Sk, Yo_L_DBar) 'Goc thep doc
            ' L_bar is reset to 50 each pass, so every leader slants 25 left and 50 up.
            L_bar = 50
            Add_Line_LT(Sk, Yo_L_DBar, Sk - L_bar * 0.5, Yo_L_end, "LA.KHAC")
            ' Sections 70 or less high get a single bar row and a flat stirrup. Taller ones also
            ' get a top row and its own callout.
            If H > 70 Then
                Add_SNode_LT(Sk, Yo_L_DoanCong_T)
                Add_Line_LT(Sk, Yo_L_DoanCong_T, Sk - L_bar * 0.5, Yo_R_end, "LA.KHAC")
            End If
        Next
        ' For example, N 2 and B 12 give "2%%c12"; %%c is AutoCAD's diameter symbol.
        Dim S_Text As String = N & "%%c" & B

        'Ve chu noi thep doc trai
        Add_SoThep_LT(Xo_View - TextW, Yo_L_end, 1)
        Add_Text_L_SMText_LT(CDbl(Xo_View) + (0.4 * SYS_Draw_Scale_LT), CDbl(Yo_L_end) + (0.8 * SYS_Draw_Scale_LT), S_Text)
        ' L_bar is 50 here, so the leader stops under the rightmost bar's leader top.
        Add_Line_LT(Xo_View, Yo_L_end, Xo_R_SBar - L_bar * 0.5, Yo_L_end, "LA.KHAC")
        'Ve chu noi thep doc phai
        If H > 70 Then
            Add_SoThep_LT(Xo_View - TextW, Yo_R_end, 2)
            Add_Text_L_SMText_LT(CDbl(Xo_View) + (0.4 * SYS_Draw_Scale_LT), CDbl(Yo_R_end) + (0.8 * SYS_Draw_Scale_LT), S_Text)
            Add_Line_LT(Xo_View, Yo_R_end, Xo_R_SBar - L_bar * 0.5, Yo_R_end, "LA.KHAC")
        End If

        'Ve the ngang A6
        If H <= 70 Then
            Add_Stirrup_CX(Xo_L_SBar, Yo_L_DBar, Xo_R_SBar - Xo_L_SBar)
        Else

            ' A single bar column leaves no width for a closed stirrup, so only the vertical form
            ' is drawn.
            If N = 1 Then
                Add_Stirrup_CY(Xo_L_SBar, Yo_L_DoanCong_T, Yo_L_DoanCong_T - Yo_L_DBar, True)
            Else
                Add_Stirrup_Main_LT(Xo_L_SBar, Yo_L_DoanCong_T, Xo_R_SBar - Xo_L_SBar, Yo_L_DoanCong_T - Yo_L_DBar, True) 'Day la the mac noi
            End If
        End If
        ' This stirrup is labelled at 150 spacing, unlike the 200 used in the flange.
        S_Text = "%%c" & 6 & SYS_A_Symbol_LT & 150
        Add_SoThep_LT(Xo_View - TextW, Yo_L_DBar_left, 3)
        Add_Text_L_SMText_LT(CDbl(Xo_View) + (0.4 * SYS_Draw_Scale_LT), CDbl(Yo_L_DBar_left) + (0.8 * SYS_Draw_Scale_LT), S_Text)
        Add_Line_LT(Xo_View, Yo_L_DBar_left, CDbl(Xo) + (Bk / 2), Yo_L_DBar_left, "LA.KHAC")
        Add_Line_LT(CDbl(Xo) + (Bk / 2), Yo_L_DBar_left, CDbl(Xo) + (Bk / 2), Yo_L_DBar - Ao2, "LA.KHAC")

    End Sub

    'Ghi chu len ban ve mat bang
    Public Sub Draw_Label_on_Plan_LT()
        Dim totalElement As Integer = Data_Element_All_Num
        For k As Integer = 1 To totalElement
            Dim E As STR_ELEMENT_INFO_LT = Data_Element_All_List(k)
            Dim P0 As Point2d = E.P1
            Dim P2 As Point2d = E.P2
            ' Lay 1 diem chen vao giua mat bang
            Dim midP As Decimal = (P0.X / 2) + (P2.X / 2)
            Dim midQ As Decimal = (P0.Y / 2) + (P2.Y / 2)
            Dim Alpha0 As Decimal = Math.Atan2((P2.Y - P0.Y), (P2.X - P0.X))
            Alpha0 = molFuncLT.Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(CDbl(Alpha0))
            '---> Xoay lai goc cho dem
            Dim Distan As Decimal = 1.5 * SYS_Work_Log_LT.Config_Plan_DScale
            ' Offsets the label 1.5 plan-scale units along the left normal of Alpha0, so it sits
            ' beside the line. For example, Alpha0 0 and scale 100 put it 150 above the midpoint.
            midP = midP - Distan * Math.Sin(Alpha0)
            midQ = midQ + Distan * Math.Cos(Alpha0)

            Dim SckSize As Decimal = SYS_Text_Height_LT * SYS_Work_Log_LT.Config_Plan_DScale
            Add_Text_M_SMText_LT_with_Height_Rotation(midP, midQ, E.WGet_Label_LT(), SckSize, Alpha0)
        Next
    End Sub
    'Ghi chu len ban ve mat bang
    Public Sub Draw_Label_on_Plan_LT1()
        ' This matches Draw_Label_on_Plan_LT except that it calls the Rotation1 text routine.
        Dim totalElement As Integer = Data_Element_All_Num
        For k As Integer = 1 To totalElement
            Dim E As STR_ELEMENT_INFO_LT = Data_Element_All_List(k)
            Dim P0 As Point2d = E.P1
            Dim P2 As Point2d = E.P2
            ' Lay 1 diem chen vao giua mat bang
            Dim midP As Decimal = (P0.X / 2) + (P2.X / 2)
            Dim midQ As Decimal = (P0.Y / 2) + (P2.Y / 2)
            Dim Alpha0 As Decimal = Math.Atan2((P2.Y - P0.Y), (P2.X - P0.X))
            Alpha0 = molFuncLT.Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(CDbl(Alpha0))
            '---> Xoay lai goc cho dem
            Dim Distan As Decimal = 1.5 * SYS_Work_Log_LT.Config_Plan_DScale
            midP = midP - Distan * Math.Sin(Alpha0)
            midQ = midQ + Distan * Math.Cos(Alpha0)

            Dim SckSize As Decimal = SYS_Text_Height_LT * SYS_Work_Log_LT.Config_Plan_DScale
            molDraw_ORGLT.Add_Text_M_SMText_LT_with_Height_Rotation1(midP, midQ, E.WGet_Label_LT(), SckSize, Alpha0)
        Next
    End Sub
End Module
