' Draws, for every span of the beam, the stirrup blocks of its elevation and the labels giving how
' many stirrups of which diameter at which spacing. Counts come from the clear span less the room
' taken by console supports with typical stirrups and by sub-points. A span uses either one
' spacing over the whole span or three zones: two end zones at S1 and a middle zone at S2, with
' bounds XA and XB set from a quarter of the clear span. All geometry is read from module-level
' arrays, with nodes and supports indexed from 0 and spans from 1, so those arrays must be filled
' for Span_Num before the call. Label placement is set by a registry value that is created as
' DUOI2 on first use.
Imports sxcad.mdl_thep_thay_doi_chieu_dai

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw
#Region "   VE CAC LOAI DAI CO BUOC"
    ''' <summary>
    ''' Xo, Yo is the drawing origin; X values from the node arrays and Y offsets from each span's
    ''' section are added to it. Every entity goes out through the shared drawing helpers, one span
    ''' at a time, and nothing is returned.
    ''' </summary>
    Public Sub Draw_Stirrup(Xo As Double, Yo As Double)
        've dai cot thep dam doan nut
        Dim i As Integer
        ' Span i lies between node i - 1 and node i, and uses Support_List(i - 1) on its left and
        ' Support_List(i) on its right.
        For i = 1 To Span_Num
            Dim Info As Stirrup_Info = Stirrup_List(i)
            Dim Dk As Integer = Info.B_Fi
            Dim S1 As Integer = CInt(Info.D_A1)
            Dim S2 As Integer = CInt(Info.E_A2)
            ' A spacing of zero or less falls back to 150, and a missing middle spacing reuses S1,
            ' so the divisions below never divide by zero.
            If S1 <= 0 Then S1 = 150
            If S2 <= 0 Then S2 = S1
            ' So_Nhanh multiplies every count below: it is 2 when F_Type_ID is 1 and 1 otherwise.
            Dim So_Nhanh = 1
            If (Stirrup_List(i).F_Type_ID = 1) Then
                So_Nhanh = 2
            End If

            ' XL and XR bound the span, between the right edge of the previous node and the left
            ' edge of this one.
            Dim XL = Xo + CDbl(XR_Node(i - 1))
            Dim XR = Xo + CDbl(XL_Node(i))
            ' D is the end-zone length: a quarter of (clear span less 100), snapped to a whole
            ' number of S1 steps, plus 50. For a 6000 clear span and S1 = 150: 5900 / 4 = 1475,
            ' 1475 / 150 = 9.83 rounds to 10, so D = 50 + 1500 = 1550.
            Dim D As Integer = CInt(50 + Math.Round(((X_ClearSpan(i) - 100) / 4) / S1) * S1)
            Dim XA = XL + D, XB = XR - D
            Dim SO_BUOC_1 As Integer
            Dim SO_BUOC_2 As Integer
            Dim SO_BUOC_3 As Integer
            ' Y1 is the beam top, taken from the span section offset, and Y0 lies one section
            ' height below it.
            Dim Y1 As Double = Yo + CDbl(Span_List(i).B_Section.D_Dy)
            'Vu dam ben duoi
            Dim Y0 As Double = Y1 - CDbl(Span_List(i).B_Section.B_H)
            Dim N_Count As Integer = Stirrup_List(i).A_Label
            Dim Str_N_Count, Str_N_Count1, Str_N_Count2 As String

            ' Distribution type 1 uses spacing S1 over the whole clear span and puts the whole
            ' count in SO_BUOC_1; any other value splits the span into zones XL-XA, XA-XB and
            ' XB-XR.
            If Stirrup_List(i).C_Distr_Type = 1 Then '---Dam phan bo
                ' Starts from the clear span less 100 and takes out each stretch whose stirrups
                ' are counted separately.
                Dim So_Dau_Garb As Decimal = X_ClearSpan(i) - 100
                Dim Num As Integer = 0
                ' A console support with typical stirrups at either end removes (n - 1) * 50 + S1
                ' of length and adds its own n stirrups to Num.
                If Support_List(i - 1).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE And Support_List(i - 1).D_Has_Stirrup_Typical Then
                    So_Dau_Garb -= (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 + S1
                    Num = Support_List(i - 1).E_Stirrup_Typical_Num
                End If
                If Support_List(i).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE And Support_List(i).D_Has_Stirrup_Typical Then
                    So_Dau_Garb -= (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 + S1
                    Num += Support_List(i).E_Stirrup_Typical_Num
                End If
                'Kiem tra doan nut
                Dim Num_Sub_Point As Integer = Span_List(i).D_SubPoint_Num
                Dim j As Integer
                For j = 1 To Num_Sub_Point
                    If SubPoint_List(i, j).D_Has_Typical Then
                        ' A sub-point with typical bars removes its section width, plus 50 per bar
                        ' on each side, plus one S1 step, and adds those 2 * F_Bar_Num stirrups. A
                        ' sub-point without them removes its width plus 100 and gives back one S1
                        ' step.
                        So_Dau_Garb -= SubPoint_List(i, j).C_Section.A_B + 2 * SubPoint_List(i, j).F_Bar_Num * 50 + S1
                        Num += 2 * SubPoint_List(i, j).F_Bar_Num
                    Else
                        So_Dau_Garb -= SubPoint_List(i, j).C_Section.A_B + 100 - S1
                    End If
                Next
                ' The count is the whole number of S1 steps, plus one for the starting stirrup,
                ' plus the separately counted ones, all times So_Nhanh. With 5900 left and S1 =
                ' 150: Int(39.33) + 1 = 40 stirrups.
                SO_BUOC_1 = So_Nhanh * (Int(So_Dau_Garb / S1) + 1) + (So_Nhanh * Num)
            Else '---Dam co dat buoc rieng
                ' Each end zone starts at length D, and the middle zone gets what remains of the
                ' clear span.
                Dim So_Dau_Garb_1 As Decimal = D
                Dim So_Dau_Garb_2 As Decimal = X_ClearSpan(i) - 2 * D
                Dim So_Dau_Garb_3 As Decimal = D
                Dim Num_1 As Integer = 0
                Dim Num_2 As Integer = 0
                Dim Num_3 As Integer = 0
                'Xet BUOC 1
                'Kiem tra doan nut
                Dim Num_Sub_Point As Integer = Span_List(i).D_SubPoint_Num
                Dim j As Integer
                For j = 1 To Num_Sub_Point
                    ' Sub-point positions are measured from X_Node of the previous node, not from
                    ' XL, and then compared with the zone bounds.
                    Dim X_Sub_Calc = CDec(Xo + CDbl(X_Node(i - 1)) + CDbl(SubPoint_List(i, j).B_X))
                    ' Zone 1 takes points with XL < x <= XA, zone 2 takes XA < x < XB, and zone 3
                    ' takes XB <= x < XR. A point at XA falls in zone 1, one at XB falls in zone
                    ' 3, and a point on XL or XR is in no zone.
                    If CDbl(X_Sub_Calc) > XL And CDbl(X_Sub_Calc) <= XA Then
                        'Nam trong vung tinh toan 1
                        If SubPoint_List(i, j).D_Has_Typical Then
                            So_Dau_Garb_1 -= SubPoint_List(i, j).C_Section.A_B
                            So_Dau_Garb_1 -= 2 * SubPoint_List(i, j).F_Bar_Num * 50 + S1
                            Num_1 += 2 * SubPoint_List(i, j).F_Bar_Num
                        Else
                            So_Dau_Garb_1 -= SubPoint_List(i, j).C_Section.A_B + 100 - S1
                        End If
                    End If
                Next
                If Support_List(i - 1).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE And Support_List(i - 1).D_Has_Stirrup_Typical Then
                    So_Dau_Garb_1 -= (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 + S1
                    Num_1 += Support_List(i - 1).E_Stirrup_Typical_Num
                End If
                SO_BUOC_1 = So_Nhanh * (Int(So_Dau_Garb_1 / S1) + 1) + (So_Nhanh * Num_1)
                'Xet BUOC 2
                'Kiem tra doan nut
                Num_Sub_Point = Span_List(i).D_SubPoint_Num
                For j = 1 To Num_Sub_Point
                    Dim X_Sub_Calc = CDec(Xo + CDbl(X_Node(i - 1)) + CDbl(SubPoint_List(i, j).B_X))
                    If CDbl(X_Sub_Calc) > XA And CDbl(X_Sub_Calc) < XB Then
                        'Nam trong vung tinh toan 2
                        If SubPoint_List(i, j).D_Has_Typical Then
                            So_Dau_Garb_2 -= SubPoint_List(i, j).C_Section.A_B
                            ' Middle-zone sub-points use S2 instead of S1 for the step taken out
                            ' or given back.
                            So_Dau_Garb_2 -= 2 * SubPoint_List(i, j).F_Bar_Num * 50 + S2
                            Num_2 += 2 * SubPoint_List(i, j).F_Bar_Num
                        Else
                            So_Dau_Garb_2 -= SubPoint_List(i, j).C_Section.A_B + 100 - S2
                        End If
                    End If
                Next
                ' The middle zone loses two S2 steps before its count is taken.
                So_Dau_Garb_2 -= 2 * S2
                SO_BUOC_2 = So_Nhanh * (Int(So_Dau_Garb_2 / S2) + 1) + (So_Nhanh * Num_2)
                'Xet BUOC 3
                'Kiem tra doan nut
                Num_Sub_Point = Span_List(i).D_SubPoint_Num
                For j = 1 To Num_Sub_Point
                    Dim X_Sub_Calc = CDec(Xo + CDbl(X_Node(i - 1)) + CDbl(SubPoint_List(i, j).B_X))
                    If CDbl(X_Sub_Calc) >= XB And CDbl(X_Sub_Calc) < XR Then
                        'Nam trong vung tinh toan 3
                        If SubPoint_List(i, j).D_Has_Typical Then
                            So_Dau_Garb_3 -= SubPoint_List(i, j).C_Section.A_B
                            So_Dau_Garb_3 -= 2 * SubPoint_List(i, j).F_Bar_Num * 50 + S1
                            Num_3 += 2 * SubPoint_List(i, j).F_Bar_Num
                        Else
                            So_Dau_Garb_3 -= SubPoint_List(i, j).C_Section.A_B + 100 - S1
                        End If
                    End If
                Next
                ' Only the right support adds to zone 3, just as only the left one adds to zone 1.
                If Support_List(i).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE And Support_List(i).D_Has_Stirrup_Typical Then
                    So_Dau_Garb_3 -= (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 + S1
                    Num_3 += Support_List(i).E_Stirrup_Typical_Num
                End If
                SO_BUOC_3 = So_Nhanh * (Int(So_Dau_Garb_3 / S1) + 1) + (So_Nhanh * Num_3)
            End If

            'TAO TEXT SO NHANH
            Str_N_Count = SO_BUOC_1 & "%%c" & Dk & SYS_MISC_ASymbol & S1
            Str_N_Count1 = SO_BUOC_2 & "%%c" & Dk & SYS_MISC_ASymbol & S2
            Str_N_Count2 = SO_BUOC_3 & "%%c" & Dk & SYS_MISC_ASymbol & S1

            'VE DAI CAT THEP DAM
            '- Chay the truoc roi dich chuyen xuong theo Oy
            Dim D_H As Decimal = Y1 - Y0
            ' The number of middle bars for this height decides where the horizontal line of the
            ' stirrup elevation sits.
            Dim bar_num_body As Integer = Return_Bar_Mid_Typical_Num(D_H)
            Dim Num1 As Integer = Int(bar_num_body / 2)
            Dim Num2 As Integer = bar_num_body - 2 * Num1
            'Buoc
            Dim grid As Decimal = Round_10_Lower(D_H / (bar_num_body + 1))
            'Diem trung
            Dim S As Decimal = (Y1 + Y0) / 2
            ' With middle bars, the line sits half a grid above the bottom, where grid is D_H /
            ' (bar count + 1) passed through Round_10_Lower. With no middle bars it stays at
            ' mid-height.
            If bar_num_body > 0 Then S = Y0 + CDbl((grid / 2))
            'Chieu dai the

            Dim Len_Bar_1 As Decimal = Span_List(i).B_Section.A_B - (2 * SYS_Bar_Ao1)
            '-Cho nay chu thich lai la [3260/300x48 3260/300x48](14)
            Call AddTH14DaiY(0, 0, XL + 50, Y0 + CDbl(SYS_Bar_Ao1), Len_Bar_1, D_H - 2 * SYS_Bar_Ao1, General_Info.A_Label.Trim, General_Info.C_Quantity, N_Count, Dk, SO_BUOC_1, "MIVELIA.MBD.TCT.MD")
            'Mat khac phuong tien phia duoi
            Call AddTH14DaiY(0, 0, XR - 50, Y0 + CDbl(SYS_Bar_Ao1), Len_Bar_1, D_H - 2 * SYS_Bar_Ao1, General_Info.A_Label.Trim, General_Info.C_Quantity, N_Count, Dk, SO_BUOC_3, "MIVELIA.MBD.TCT.MD")
            ' The two end blocks drawn just above sit 50 inside XL and XR and carry the SO_BUOC_1
            ' and SO_BUOC_3 counts. This line at height S joins them, and sticks mark its ends.
            Call Add_Line(CDec(XL + 50), S, CDec(XR - 50), S, LA_KHAC)
            Call Add_Stick(CDec(XL + 50), S)
            Call Add_Stick(CDec(XR - 50), S)

            '- Chu thich so nhanh----------------------------------------------------
            Dim Ghi_Chu_The_Dai_Dam = CStr(My.Computer.Registry.GetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", Nothing))
            If String.IsNullOrEmpty(Ghi_Chu_The_Dai_Dam) = True Then
                Ghi_Chu_The_Dai_Dam = "DUOI2"
                My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", Ghi_Chu_The_Dai_Dam)
            End If
            If Stirrup_List(i).C_Distr_Type = 1 Then '---Dam phan bo
                ' Centres the label on the span by stepping back 2.96 text heights, but never
                ' starts it nearer than 4 text heights to XL, since Xo plus XR_Node(i - 1) is XL.
                Dim Xt As Decimal = CDbl(Math.Max(CDbl((XL + XR) / 2 - 2.96 * CDbl(SYS_D_TextH_SM)), Xo + CDbl(XR_Node(i - 1)) + CDbl(4 * SYS_D_TextH_SM)))
                ' TREN draws a leader from the line up to 180 above the top, a shelf 5.92 text
                ' heights long, the bar mark past its end and the count text on the shelf. DUOI
                ' does the same below Y0 by SYS_DB_H6.
                If Ghi_Chu_The_Dai_Dam = "TREN" Then
                    Call Add_PLine2(Xt, S, Xt, Y1 + 180, Xt + 5.92 * SYS_D_TextH_SM, Y1 + 180, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y1 + 180, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y1 + 180 + 0.32 * SYS_D_TextH_SM, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "TREN2" Then
                    ' TREN2 and DUOI2 place the mark and text with no leader, over Max_Y or under
                    ' Min_Y, so every span's label shares one height.
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI" Then
                    Call Add_PLine2(Xt, S, Xt, Y0 - SYS_DB_H6, Xt + 5.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y0 - SYS_DB_H6 + 0.32 * SYS_D_TextH_SM, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI2" Then
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Min_Y - 170, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Min_Y - 200, Str_N_Count, 0.65D)
                Else
                    ' Any other stored value is handled like TREN2.
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count, 0.65D)
                End If
            Else '---Dam co dat buoc rieng
                'Tinh phan chia so nhanh cho dam co dat buoc
                Dim A As Integer = SO_BUOC_2 \ 2
                ' The middle count is split between the two middle blocks at XA and XB, with the
                ' odd one going to B: 41 gives A = 20 and B = 21.
                Dim B As Integer = SO_BUOC_2 - A

                Call AddTH14DaiY(0, 0, XA, Y0 + CDbl(SYS_Bar_Ao1), Len_Bar_1, D_H - 2 * SYS_Bar_Ao1, General_Info.A_Label.Trim, General_Info.C_Quantity, N_Count, Dk, A, "MIVELIA.MBD.TCT.MD")
                'Mat khac phuong tien phia duoi
                Call AddTH14DaiY(0, 0, XB, Y0 + CDbl(SYS_Bar_Ao1), Len_Bar_1, D_H - 2 * SYS_Bar_Ao1, General_Info.A_Label.Trim, General_Info.C_Quantity, N_Count, Dk, B, "MIVELIA.MBD.TCT.MD")
                ' Sticks mark the zone bounds XA and XB on the line at height S.
                Call Add_Stick(CDec(XA), S)
                Call Add_Stick(CDec(XB), S)

                '*** SO THEP PHAN 1
                Dim Xt As Decimal = (XL + XA) / 2 - 2.96 * CDbl(SYS_D_TextH_SM)
                ' The zone 1 label is centred on XL-XA, less 2.96 text heights, and uses the S1
                ' text; each mode places it as in the single-spacing case.
                If Ghi_Chu_The_Dai_Dam = "TREN" Then
                    Call Add_PLine2(Xt, S, Xt, Y1 + 180, Xt + 5.92 * SYS_D_TextH_SM, Y1 + 180, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y1 + 180, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y1 + 180 + 0.32 * SYS_D_TextH_SM, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "TREN2" Then
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI" Then
                    Call Add_PLine2(Xt, S, Xt, Y0 - SYS_DB_H6, Xt + 5.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y0 - SYS_DB_H6 + 0.32 * SYS_D_TextH_SM, Str_N_Count, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI2" Then
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Min_Y - 170, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Min_Y - 200, Str_N_Count, 0.65D)
                Else
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count, 0.65D)
                End If
                '*** SO THEP PHAN 2
                Xt = (XA + XB) / 2 - 2.96 * CDbl(SYS_D_TextH_SM)
                ' The zone 2 label is centred on XA-XB and uses the S2 text.
                If Ghi_Chu_The_Dai_Dam = "TREN" Then
                    Call Add_PLine2(Xt, S, Xt, Y1 + 180, Xt + 5.92 * SYS_D_TextH_SM, Y1 + 180, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y1 + 180, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y1 + 180 + 0.32 * SYS_D_TextH_SM, Str_N_Count1, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "TREN2" Then
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count1, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI" Then
                    Call Add_PLine2(Xt, S, Xt, Y0 - SYS_DB_H6, Xt + 5.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y0 - SYS_DB_H6 + 0.32 * SYS_D_TextH_SM, Str_N_Count1, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI2" Then
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Min_Y - 170, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Min_Y - 200, Str_N_Count1, 0.65D)
                Else
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count1, 0.65D)
                End If
                '*** SO THEP PHAN 3
                Xt = (XB + XR) / 2 + 2.96 * CDbl(SYS_D_TextH_SM)
                ' The zone 3 label is shifted 2.96 text heights right of the XB-XR centre, not
                ' left, and uses the S1 text built from SO_BUOC_3.
                If Ghi_Chu_The_Dai_Dam = "TREN" Then
                    Call Add_PLine2(Xt, S, Xt, Y1 + 180, Xt + 5.92 * SYS_D_TextH_SM, Y1 + 180, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y1 + 180, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y1 + 180 + 0.32 * SYS_D_TextH_SM, Str_N_Count2, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "TREN2" Then
                    ' In TREN2 and DUOI2, the zone 3 mark sits at Xt with the text 3.1 text
                    ' heights to its left, the reverse of the other zones' order. The fallback
                    ' branch keeps the usual order.
                    Call Add_SoThep(Xt, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt - 3.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count2, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI" Then
                    Call Add_PLine2(Xt, S, Xt, Y0 - SYS_DB_H6, Xt + 5.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, LA_KHAC)
                    Call Add_SoThep(Xt + 6.92 * SYS_D_TextH_SM, Y0 - SYS_DB_H6, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Y0 - SYS_DB_H6 + 0.32 * SYS_D_TextH_SM, Str_N_Count2, 0.65D)
                ElseIf Ghi_Chu_The_Dai_Dam = "DUOI2" Then
                    Call Add_SoThep(Xt, Min_Y - 170, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt - 3.1 * SYS_D_TextH_SM, Min_Y - 200, Str_N_Count2, 0.65D)
                Else
                    Call Add_SoThep(Xt + 6.1 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 95, N_Count)
                    Call Add_Text_M_SMText_With_WF(Xt + 2.96 * SYS_D_TextH_SM, Max_Y + SYS_DB_H1 + 60, Str_N_Count2, 0.65D)
                End If
            End If

        Next i
    End Sub
#End Region

End Module
