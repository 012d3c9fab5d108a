' Draws the stirrup detail of one beam cross-section, using the shared Beam_Section_Total_Info
' record and the SYS_ drawing settings. Draw_SB_Stirrup_Ex first finds the inner rectangle of the
' stirrup from the scaled section size and the two cover offsets. It then picks the height of the
' label row. Next it places the outer stirrup and any inner stirrup, U or leg, according to the
' bar arrangement ID and the stirrup type. It ends with leader lines, marks and text, and adds a
' second label row when there is an inner part.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module molDraw

    ''' <summary>
    ''' Xo is the horizontal centre of the section and Yo its top edge, because the extents below
    ''' are measured from them. End_Section chooses spacing D_A1 instead of E_A2, and it changes how
    ''' the label height is picked when there are no middle bars.
    ''' </summary>
    Public Sub Draw_SB_Stirrup_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean) 'VE THEP DAI'
        Dim SB_Stirrup_Info As New Stirrup_Info
        SB_Stirrup_Info = Beam_Section_Total_Info.M_Stirrup
        Dim SB_B As Decimal
        SB_B = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim SB_H As Decimal
        SB_H = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        '----
        Dim SB_Bar_ID As Integer
        SB_Bar_ID = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim SB_Bar_Cap_Info As Bar_Capacity_Info
        SB_Bar_Cap_Info = Bar_Capacity(SB_Bar_ID)

        Dim L_X1_T As Decimal 'Danh MUC'
        '----
        L_X1_T = Xo - SB_B / 2 - 7 * SYS_D_TextH_SM
        '---KHAI NORLAZO VI TRI THEP---'
        Dim X1_B0_B As Decimal
        Dim X1_B0_E As Decimal
        ' The stirrup centreline is inset from each face by Ao1 plus Ao2. X1_B0 and Y1_B0 become
        ' the width and height of that inner rectangle, with Y1_B0_B at its top and Y1_B0_E at its
        ' bottom.
        X1_B0_B = Xo - SB_B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        X1_B0_E = Xo + SB_B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim X1_B0 As Decimal
        X1_B0 = X1_B0_E - X1_B0_B
        '----
        Dim Y1_B0_B As Decimal
        Dim Y1_B0_E As Decimal
        Y1_B0_B = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Y1_B0_E = Yo - SB_H + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Y1_B0 As Decimal
        Y1_B0 = Y1_B0_B - Y1_B0_E
        '----

        Dim V_Y_TextTop As Decimal 'CHIEU CAO TEXT PHIA TREN'
        ' By default the label sits at mid-height of the stirrup, and the branches below replace
        ' this in most cases.
        V_Y_TextTop = (Y1_B0_B + Y1_B0_E) / 2

        Dim Bar_Mid_Typical As Integer
        ' The height is divided back by the scale factor, so Bar_Mid_Typical_Num gets the unscaled
        ' section height.
        Bar_Mid_Typical = Bar_Mid_Typical_Num(SB_H / SYS_Draw_Scale_factor)
        Dim Bar_Mid_Half_Num As Integer
        ' Int halves the count, so D_Text_Get_Gach is 1 for an odd count and 0 for an even one.
        ' For 3 middle bars this gives 1 and 1, and for 2 it gives 1 and 0.
        Bar_Mid_Half_Num = Int(Bar_Mid_Typical / 2)
        Dim D_Text_Get_Gach As Integer
        D_Text_Get_Gach = Bar_Mid_Typical - 2 * Bar_Mid_Half_Num
        Dim PTA_0 As Decimal
        ' PTA_0 is the section height split into Bar_Mid_Typical + 1 equal gaps and rounded down
        ' by Round_10_Lower. Only the even-count branch uses it.
        PTA_0 = Round_10_Lower(SB_H / (Bar_Mid_Typical + 1))

        ' With no middle bars, the label moves only when additional bars sit on one side alone.
        ' Top-only bars move it down by half the cover plus 1.4 text heights, and bottom-only bars
        ' move it up by the same amount. Away from the end section, only the bottom bars are
        ' checked.
        If Bar_Mid_Typical = 0 Then
            If End_Section = True Then 'TH LA THEP 1 HAY 2 HANG DAP DAI'

                If Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity > 0 And Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = 0 Then
                    V_Y_TextTop = Yo - SB_H / 2 - (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 - 1.4 * SYS_D_TextH_SM
                ElseIf Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = 0 And Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                    V_Y_TextTop = Yo - SB_H / 2 + (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 + 1.4 * SYS_D_TextH_SM
                End If

            Else
                If Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                    V_Y_TextTop = Yo - SB_H / 2 + (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 + 1.4 * SYS_D_TextH_SM
                End If
            End If
        Else
            ' One middle bar puts the label 2.8 text heights below mid-height, and any other odd
            ' count puts it 3.2 above. An even count drops it half a gap and then raises it 3.2
            ' text heights.
            If D_Text_Get_Gach = 1 Then
                If Bar_Mid_Typical = 1 Then
                    V_Y_TextTop = Yo - SB_H / 2 - 2.8 * SYS_D_TextH_SM
                Else
                    V_Y_TextTop = Yo - SB_H / 2 + 3.2 * SYS_D_TextH_SM
                End If
            Else
                V_Y_TextTop = Yo - SB_H / 2 - (PTA_0 * 0.5) + 3.2 * SYS_D_TextH_SM
            End If
        End If

        've DST'
        Dim X2_SB01 As Decimal
        Dim X3_SB01 As Decimal

        ' X2_SB01 is the left x of the inner part and X3_SB01 its width, as fractions of the inner
        ' width W. ID 4 gives left + W/4 with width W/2. ID 5 sets only X2_SB01, at the centre.
        ' Any ID outside 3 to 8 leaves both values at zero.
        Select Case SB_Bar_ID
            Case 3
                X2_SB01 = X1_B0_B + X1_B0 / 3
                X3_SB01 = X1_B0 / 3
            Case 4
                X2_SB01 = X1_B0_B + X1_B0 / 4
                X3_SB01 = 2 * X1_B0 / 4
            Case 5
                X2_SB01 = X1_B0_B + X1_B0 / 2
            Case 6
                X2_SB01 = X1_B0_B + 2 * X1_B0 / 5
                X3_SB01 = X1_B0 / 5
            Case 7
                X2_SB01 = X1_B0_B + 2 * X1_B0 / 6
                X3_SB01 = 2 * X1_B0 / 6
            Case 8
                X2_SB01 = X1_B0_B + 3 * X1_B0 / 8
                X3_SB01 = 2 * X1_B0 / 8
        End Select
        '----
        If SB_Bar_ID <> 0 Then
            Call Add_Stirrup_Main(X1_B0_B, Y1_B0_B, X1_B0, Y1_B0, True) 'DAI MAIN'
        End If

        Select Case Beam_Section_Total_Info.M_Stirrup.F_Type_ID 'STYLE'
            Case 1, 2 'stirrups'
                Call Add_Stirrup_Main(X2_SB01, Y1_B0_B, X3_SB01, Y1_B0, False) 'DAI SUP'
            Case 3 'U benuoc'
                Call Add_Stirrup_Sub_U(X2_SB01, Y1_B0_B, X3_SB01, Y1_B0)
            Case 4 'U dong'
                Select Case SB_Bar_ID
                    ' ID 0 and ID 5 both put one leg at the centre, since X1_B0_B + X1_B0/2 equals
                    ' Xo. Every other ID adds a second leg at the right edge of the inner part.
                    Case 0
                        Call Add_Stirrup_Sub_C(Xo, Y1_B0_B, Y1_B0, True) 'TRUNG'
                    Case 5
                        Call Add_Stirrup_Sub_C(X2_SB01, Y1_B0_B, Y1_B0, True) 'TRUNG'
                    Case Else
                        Call Add_Stirrup_Sub_C(X2_SB01, Y1_B0_B, Y1_B0, True) 'TRUNG'
                        Call Add_Stirrup_Sub_C((X2_SB01 + X3_SB01), Y1_B0_B, Y1_B0, False) 'GOC'
                End Select
        End Select

        '---Ghi thep ---'
        Dim Str_Sub_Bar As String
        If End_Section = True Then 'TH LA THEP 1 HAY 2 HANG DAP DAI'
            ' "%%c" is the AutoCAD control code for the diameter sign.
            Str_Sub_Bar = "%%c" & SB_Stirrup_Info.B_Fi & SYS_MISC_ASymbol & SB_Stirrup_Info.D_A1
        Else
            Str_Sub_Bar = "%%c" & SB_Stirrup_Info.B_Fi & SYS_MISC_ASymbol & SB_Stirrup_Info.E_A2
        End If
        ' For type 1 the text gets a "2" prefix, and the leader runs on to the inner stirrup's
        ' left leg, with a mark on both left legs. Every other type marks one leg, which is the
        ' centre one when the ID is 0.
        If SB_Stirrup_Info.F_Type_ID = 1 Then
            Str_Sub_Bar = "2" & Str_Sub_Bar
            Call Add_Line(L_X1_T, V_Y_TextTop, X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop, "LA.KHAC") 'VACH DUNG Ghi CHU'
            Call Add_Stick(X1_B0_B - SYS_Bar_Ao2, V_Y_TextTop) 'cham'
            Call Add_Stick(X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop) 'cham'
        Else
            If SB_Bar_ID = 0 Then
                Call Add_Line(L_X1_T, V_Y_TextTop, Xo - SYS_Bar_Ao2, V_Y_TextTop, "LA.KHAC") 'VACH DUNG Ghi CHU'
                Call Add_Stick(Xo - SYS_Bar_Ao2, V_Y_TextTop) 'cham'
            Else
                Call Add_Line(L_X1_T, V_Y_TextTop, X1_B0_B - SYS_Bar_Ao2, V_Y_TextTop, "LA.KHAC") 'VACH DUNG Ghi CHU'
                Call Add_Stick(X1_B0_B - SYS_Bar_Ao2, V_Y_TextTop) 'cham'
            End If
        End If
        Call Add_SoThep(L_X1_T - SYS_D_TextH_SM, V_Y_TextTop, SB_Stirrup_Info.A_Label)
        ' The text sits 0.4 text heights right of the leader start and 0.32 above the line.
        Call Add_Text_L_SMText(L_X1_T + (0.4 * SYS_D_TextH_SM), V_Y_TextTop + (0.32 * SYS_D_TextH_SM), Str_Sub_Bar)

        ' With ID 0 there is no inner part to label, so the method ends here.
        If SB_Bar_ID = 0 Then Exit Sub '***'

        '-----TH CO THEP SUB-BAR================
        Str_Sub_Bar = "%%c" & SYS_STIRRUP_SUB_Fi & SYS_MISC_ASymbol & SYS_STIRRUP_SUB_A
        Select Case SB_Stirrup_Info.F_Type_ID
            Case 2, 3 'MOT NHANH'
                Call Add_Line(L_X1_T, V_Y_TextTop - 2 * SYS_D_TextH_SM, X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM, "LA.KHAC") 'VACH DUNG Ghi CHU'
                Call Add_Stick(X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM) 'cham'
                Call Add_SoThep(L_X1_T - SYS_D_TextH_SM, V_Y_TextTop - 2 * SYS_D_TextH_SM, SB_Stirrup_Info.H_Sub_Label)
                Call Add_Text_L_SMText(L_X1_T + (0.4 * SYS_D_TextH_SM), V_Y_TextTop - 2 * SYS_D_TextH_SM + (0.32 * SYS_D_TextH_SM), Str_Sub_Bar)
            Case 4 'HAI NHANH
                ' The single centre leg of ID 5 needs one mark. Otherwise both legs are marked,
                ' the leader reaches Ao2 past the right leg, and the text gets a "2" prefix.
                If SB_Bar_ID = 5 Then 'TT#THEM THAY DOI , BO NHANH GOC = BONG PHAI'
                    Call Add_Line(L_X1_T, V_Y_TextTop - 2 * SYS_D_TextH_SM, X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM, "LA.KHAC") 'VACH DUNG Ghi CHU'
                    Call Add_Stick(X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM) 'cham'
                    Call Add_SoThep(L_X1_T - SYS_D_TextH_SM, V_Y_TextTop - 2 * SYS_D_TextH_SM, SB_Stirrup_Info.H_Sub_Label)
                    Call Add_Text_L_SMText(L_X1_T + (0.4 * SYS_D_TextH_SM), V_Y_TextTop - 2 * SYS_D_TextH_SM + (0.32 * SYS_D_TextH_SM), Str_Sub_Bar)
                Else
                    Str_Sub_Bar = "2" & Str_Sub_Bar
                    Call Add_Line(L_X1_T, V_Y_TextTop - 2 * SYS_D_TextH_SM, X2_SB01 + X3_SB01 + SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM, "LA.KHAC") 'VACH DUNG Ghi CHU'
                    Call Add_Stick(X2_SB01 - SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM) 'cham'
                    Call Add_Stick(X2_SB01 + X3_SB01 + SYS_Bar_Ao2, V_Y_TextTop - 2 * SYS_D_TextH_SM) 'cham'
                    Call Add_SoThep(L_X1_T - SYS_D_TextH_SM, V_Y_TextTop - 2 * SYS_D_TextH_SM, SB_Stirrup_Info.H_Sub_Label)
                    Call Add_Text_L_SMText(L_X1_T + (0.4 * SYS_D_TextH_SM), V_Y_TextTop - 2 * SYS_D_TextH_SM + (0.32 * SYS_D_TextH_SM), Str_Sub_Bar)
                End If
        End Select

    End Sub

End Module
