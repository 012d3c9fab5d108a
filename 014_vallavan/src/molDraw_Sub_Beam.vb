Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Partial Module molDraw
    'Su dung de thay the cac function cu trong Module molDraw_BEAM.vb
#Region "BEAM"

    
#Region "Add Bottom Bar K_ Sub"

    ''' <summary>
    ''' Marks the extra bottom bars on one section with tick marks, a leader line, a count and
    ''' diameter label, and a bar mark. The section centre is Xo and its top edge is Yo.
    ''' </summary>
    Public Sub Draw_SB_Add_Bottom_K_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        'Ve cac thep phu trong tang duoi tai mot tiet dien bat ky
        Dim B, H As Decimal
        ' B and H are scaled to drawing units. The cover offsets Ao1 and Ao2 and the text height
        ' are added unscaled.
        B = molSYS_VAR.Beam_Section_Total_Info.C_Section.A_B * molSYS_VAR.SYS_Draw_Scale_factor
        H = molSYS_VAR.Beam_Section_Total_Info.C_Section.B_H * molSYS_VAR.SYS_Draw_Scale_factor
        Dim Capacity_ID As Integer = molSYS_VAR.Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Bar_Capacity_IN As molSYS_TYPE.Bar_Capacity_Info = Bar_Capacity(Capacity_ID)

        'Declare local var for Drawing
        Dim BarInfo As molSYS_TYPE.Bar_Main_Info
        Dim R_Al, R_Aw, L1, L2, Dc, Yc As Decimal
        ' The tick row sits 0.8 text heights above the inner bottom limit. For example, H 500, Ao1
        ' + Ao2 = 40 and text height 2.5 give Yc = Yo - 458.
        BarInfo = molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K
        'Calculate Left limit of Part R of Bar (Tinh goc trai Phan ban kinh uon Thanh thep chinh)
        R_Al = Xo - B / 2 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2
        ' Calculate Right limit of Part R of Bar  (Tinh goc phai Phan ban kinh uon Thanh thep)
        R_Aw = Xo + B / 2 - molSYS_VAR.SYS_Bar_Ao1 - molSYS_VAR.SYS_Bar_Ao2
        'Chon vi tri diem dau ve thanh thep Yc (Tren tiet dien B x H)
        Yc = Yo - H + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 0.8 * molSYS_VAR.SYS_D_TextH_SM
        'Dinh nghia diem Yo2
        Dim Yc2 As Decimal
        'Chon khoang cach giua 02 thep
        Dc = 0.8 * molSYS_VAR.SYS_D_TextH_SM
        'CHon vi tri noi ket thuc thanh thep
        L1 = Xo - B / 2 - 7 * molSYS_VAR.SYS_D_TextH_SM

        ' With no bars, the sub returns early, so no tick, leader or label is drawn.
        If Not BarInfo.C_Quantity >= 1 Then ' Neu khong co thanh nao thi ngung
            Exit Sub
        End If
        ' Capacity_ID 0 draws a single tick at the centre. Yc2 then stays 0, and the Select below
        ' has no case for 0, so no other ticks are added.
        If Capacity_ID = 0 Then ' Draw common horizontal section bar
            Call Add_SNode(Xo, Yc)
            Call Add_Line(Xo, Yc, Xo - 0.5 * Dc, Yc + Dc, "LA.KHAC")
        Else
            Call Add_SNode(R_Al, Yc)
            Call Add_Line(R_Al, Yc, R_Al - 0.5 * Dc, Yc + Dc, "LA.KHAC")

            ' The top end of this right tick is (R_Aw - 0.5 * Dc, Yc + Dc). The leader line drawn
            ' after the Select stops exactly there, so each tick rises to meet that leader.
            Call Add_SNode(R_Aw, Yc)
            Call Add_Line(R_Aw, Yc, R_Aw - 0.5 * Dc, Yc + Dc, "LA.KHAC")
            ' Yc2 is the horizontal pitch between A_Capacity evenly spaced bar slots from R_Al to
            ' R_Aw. For example, a span of 240 with A_Capacity 4 gives a pitch of 80. A tick at
            ' R_Al + k * Yc2 marks slot k.
            Yc2 = (R_Aw - R_Al) / (Bar_Capacity_IN.A_Capacity - 1)
        End If
        Select Case Capacity_ID
            Case 1
                ' The two end ticks are already drawn, so this loop adds only the C_Quantity - 2
                ' inner slots. A count of 4 adds slots 1 and 2. A count of 2 adds none.
                For i = 1 To BarInfo.C_Quantity - 2
                    Call Add_SNode(R_Al + i * Yc2, Yc)
                    Call Add_Line(R_Al + i * Yc2, Yc, R_Al + i * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")
                Next i
            Case 2, 3
                ' Only a count of 4 adds inner ticks here. Any other count keeps just the two end
                ' ticks.
                If BarInfo.C_Quantity = 4 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
            Case 4, 5
                If BarInfo.C_Quantity = 3 Then
                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
                If BarInfo.C_Quantity = 4 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")
                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")
                End If

                If BarInfo.C_Quantity = 5 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
            Case 6
                ' For a count of 4, the inner ticks go at slots 2 and 3. Case 7 uses slots 2 and
                ' 4, and case 8 uses slots 3 and 5.
                If BarInfo.C_Quantity = 4 Then
                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
                If BarInfo.C_Quantity = 6 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 4 * Yc2, Yc)
                    Call Add_Line(R_Al + 4 * Yc2, Yc, R_Al + 4 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")
                End If
            Case 7
                If BarInfo.C_Quantity = 4 Then
                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 4 * Yc2, Yc)
                    Call Add_Line(R_Al + 4 * Yc2, Yc, R_Al + 4 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
                If BarInfo.C_Quantity = 7 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 4 * Yc2, Yc)
                    Call Add_Line(R_Al + 4 * Yc2, Yc, R_Al + 4 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 5 * Yc2, Yc)
                    Call Add_Line(R_Al + 5 * Yc2, Yc, R_Al + 5 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
            Case 8
                If BarInfo.C_Quantity = 4 Then
                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 5 * Yc2, Yc)
                    Call Add_Line(R_Al + 5 * Yc2, Yc, R_Al + 5 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
                If BarInfo.C_Quantity = 9 Then
                    Call Add_SNode(R_Al + Yc2, Yc)
                    Call Add_Line(R_Al + Yc2, Yc, R_Al + Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 2 * Yc2, Yc)
                    Call Add_Line(R_Al + 2 * Yc2, Yc, R_Al + 2 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 3 * Yc2, Yc)
                    Call Add_Line(R_Al + 3 * Yc2, Yc, R_Al + 3 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 4 * Yc2, Yc)
                    Call Add_Line(R_Al + 4 * Yc2, Yc, R_Al + 4 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 5 * Yc2, Yc)
                    Call Add_Line(R_Al + 5 * Yc2, Yc, R_Al + 5 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 6 * Yc2, Yc)
                    Call Add_Line(R_Al + 6 * Yc2, Yc, R_Al + 6 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                    Call Add_SNode(R_Al + 7 * Yc2, Yc)
                    Call Add_Line(R_Al + 7 * Yc2, Yc, R_Al + 7 * Yc2 - 0.5 * Dc, Yc + Dc, "LA.KHAC")

                End If
        End Select
        'Ve duong dan ngan cua duong the hien cua thanh the
        Call Add_Line(L1, Yc + Dc, R_Aw - 0.5 * Dc, Yc + Dc, "LA.KHAC")

        'So thep
        Call Add_Text_L_SMText(L1 + 0.4 * molSYS_VAR.SYS_D_TextH_SM, Yc + Dc + 0.32 * molSYS_VAR.SYS_D_TextH_SM, BarInfo.C_Quantity & "%%c" & BarInfo.B_Fi)
        'Ghi ky hieu cua thanh thep_So Thep
        Call Add_SoThep(L1 - molSYS_VAR.SYS_D_TextH_SM, Yc + Dc, BarInfo.A_Label)
    End Sub
#End Region
#Region "CONKE Draw SG"

    ''' <summary>
    ''' Draws the spacer bars with their leaders and labels. The top spacer is drawn first and the
    ''' bottom spacer second.
    ''' </summary>
    Public Sub Draw_SB_CONKE(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        'Ve moi
        'Bo tri moi cho thanh chinh trong combo hinh
        'CHu y: Neu thanh chinh duoi keo dai ra pha xa goi thi gioi han cua Xo
        'khong duoc chon duong truc giua
        'vi du neu dam Xo-B/2, xa goi Xo-400 den Xo truc giua
        'thi Xc, bang xo-200 << khong tim thay CONKE
        Dim B, H, ConKe_1_X, Yc1, Line_L1, Line_L2 As Decimal
        Dim Capacity_ID As Integer
        B = molSYS_VAR.Beam_Section_Total_Info.C_Section.A_B * molSYS_VAR.SYS_Draw_Scale_factor
        H = molSYS_VAR.Beam_Section_Total_Info.C_Section.B_H * molSYS_VAR.SYS_Draw_Scale_factor
        Capacity_ID = molSYS_VAR.Beam_Section_Total_Info.Q_BarCapacity_ID
        'Ve Hinh node cua chu thich sat mep trai dam
        Line_L1 = Xo - B / 2 - 7 * molSYS_VAR.SYS_D_TextH_SM

        'Chon vi tri mac dinh thanh con ke goc X
        ConKe_1_X = Xo - 0.8 * molSYS_VAR.SYS_Bar_Ao1  'Danh cho truong hop comming
        'Kiem tra tinh chinh xac vi tri ve For chinh xac hon De phong truong hop Bug
        Dim Bar_Capacity_IN As molSYS_TYPE.Bar_Capacity_Info = Bar_Capacity(Capacity_ID)
        ' Even capacities aim the leader at the centre Xo. Odd capacities shift it 0.8 * Ao1 to
        ' the left. Any other capacity keeps the default set above, which equals the odd-capacity
        ' case.
        Select Case Bar_Capacity_IN.A_Capacity
            Case 4, 6, 8    'Neu nam truong hop Conke An ve mep Goi'
                ConKe_1_X = Xo
            Case 5, 7, 9    'Neu nam truong hop Conke ke mep Goi'
                ConKe_1_X = Xo - 0.8 * molSYS_VAR.SYS_Bar_Ao1
        End Select


        Yc1 = Yo - molSYS_VAR.SYS_Bar_Ao1 - molSYS_VAR.SYS_Bar_Ao2   'Tren tiet dien B x H

        'Tinh Line Line_L2 So Nguoc Lai
        Line_L2 = Yo - H + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2

        'Be rong cua Thanh Thep Duoc The Hien
        Dim Line_L3 As Decimal

        Dim CONKE_Text As String
        Dim BarInfo As molSYS_TYPE.Bar_Main_Info  ' Thanh thep can Dung de the hien
        BarInfo = molSYS_VAR.Beam_Section_Total_Info.P_CONKE
        ' "%%c" is the AutoCAD control code for the diameter symbol.
        CONKE_Text = "%%c" & molSYS_VAR.SYS_CONKE_Fi & molSYS_VAR.SYS_MISC_ASymbol & molSYS_VAR.SYS_CONKE_A1
        ' The top spacer is drawn only on an end section that has at least 3 top K bars.
        If molSYS_VAR.Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity >= 3 And End_Section Then 'Neu thanh chinh <3 khong ve con Ke
            'Ve Tang Tren        
            If End_Section = True Then
                ' When extra top M bars exist, the leader is set 2 text heights higher.
                If molSYS_VAR.Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity > 0 Then   'CO' chen them thep
                    Line_L3 = molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 5.2 * molSYS_VAR.SYS_D_TextH_SM
                Else
                    Line_L3 = molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 3.2 * molSYS_VAR.SYS_D_TextH_SM
                End If
            Else
                Line_L3 = molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 3.2 * molSYS_VAR.SYS_D_TextH_SM

            End If

            Call Add_Line(Line_L1, Yc1 + Line_L3, ConKe_1_X - 0.5 * Line_L3, Yc1 + Line_L3, "LA.KHAC")
            ' The diagonal runs from the end of the horizontal leader down to 0.14 text heights
            ' right of ConKe_1_X, at the top of the spacer band.
            Call Add_Line(ConKe_1_X - 0.5 * Line_L3, Yc1 + Line_L3, ConKe_1_X + 0.14 * molSYS_VAR.SYS_D_TextH_SM, Yc1 - 0.28 * molSYS_VAR.SYS_D_TextH_SM, "LA.KHAC")
            'So thep- Text SG duoi' ngay' truc giao bat dau Cua NODE
            Call Add_Text_L_SMText(Line_L1 + 0.4 * molSYS_VAR.SYS_D_TextH_SM, Yc1 + Line_L3 + 0.32 * molSYS_VAR.SYS_D_TextH_SM, CONKE_Text)
            Call Add_SoThep(Line_L1 - molSYS_VAR.SYS_D_TextH_SM, Yc1 + Line_L3, BarInfo.A_Label)
            ' The spacer band spans from 0.28 to 0.52 text heights below Yc1. It overhangs the
            ' inner bar limits by 0.16 text heights on each side.
            Call Add_CONKE(Xo - B / 2 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 - 0.16 * molSYS_VAR.SYS_D_TextH_SM, Yc1 - 0.28 * molSYS_VAR.SYS_D_TextH_SM, Xo + B / 2 - molSYS_VAR.SYS_Bar_Ao1 - molSYS_VAR.SYS_Bar_Ao2 + 0.16 * molSYS_VAR.SYS_D_TextH_SM, Yc1 - 0.52 * molSYS_VAR.SYS_D_TextH_SM)
        End If

        'Ve 1 Con Ke o tang duoi_CONKE SG
        If End_Section = True Then
            ' Returning here skips only the bottom spacer. A top spacer drawn above stays in
            ' place.
            If Not molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity >= 3 Then Exit Sub
            Line_L3 = molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 3.2 * molSYS_VAR.SYS_D_TextH_SM
        Else
            If Not molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity >= 3 Then Exit Sub
            Line_L3 = molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 + 3.2 * molSYS_VAR.SYS_D_TextH_SM

        End If
        ' This mirrors the top spacer: the leader sits Line_L3 below the inner bottom limit, and
        ' the spacer band lies 0.28 to 0.52 text heights above it.
        Call Add_Line(Line_L1, Line_L2 - Line_L3, ConKe_1_X - 0.5 * Line_L3, Line_L2 - Line_L3, "LA.KHAC")
        Call Add_Line(ConKe_1_X - 0.5 * Line_L3, Line_L2 - Line_L3, ConKe_1_X + 0.14 * molSYS_VAR.SYS_D_TextH_SM, Line_L2 + 0.28 * molSYS_VAR.SYS_D_TextH_SM, "LA.KHAC")
        'So thep- Text SG duoi' ngay' truc giao bat dau Cua NODE
        Call Add_Text_L_SMText(Line_L1 + 0.4 * molSYS_VAR.SYS_D_TextH_SM, Line_L2 - Line_L3 + 0.32 * molSYS_VAR.SYS_D_TextH_SM, CONKE_Text)
        Call Add_SoThep(Line_L1 - molSYS_VAR.SYS_D_TextH_SM, Line_L2 - Line_L3, BarInfo.A_Label)
        Call Add_CONKE(Xo - B / 2 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_Bar_Ao2 - 0.16 * molSYS_VAR.SYS_D_TextH_SM, Line_L2 + 0.28 * molSYS_VAR.SYS_D_TextH_SM, Xo + B / 2 - molSYS_VAR.SYS_Bar_Ao1 - molSYS_VAR.SYS_Bar_Ao2 + 0.16 * molSYS_VAR.SYS_D_TextH_SM, Line_L2 + 0.52 * molSYS_VAR.SYS_D_TextH_SM)

    End Sub
#End Region
#End Region
End Module
