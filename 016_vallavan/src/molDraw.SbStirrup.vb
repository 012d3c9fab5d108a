' Draws one beam cross-section's stirrups and their labels from the shared Beam_Section_Total_Info
' record, with Xo as the section's horizontal centre and Yo its top edge. The stirrup outline is
' inset by the cover. The capacity ID and stirrup type then choose the outer stirrup and an inner
' sub-stirrup. A leader height is picked to clear the side bars before the main label and, for
' non-zero capacity IDs, the sub-stirrup label are written.
Partial Module molDraw
'#Draw Stirrup
    Public Sub Draw_SB_Stirrup_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        '#Draw Beam Section
        '===================
        Dim Tmp_Info As Stirrup_Info = Beam_Section_Total_Info.M_Stirrup
        ' Sizes are scaled to drawing units here, so all coordinates below are scaled; the
        ' side-bar count query divides the scale back out.
        Dim B As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim Tmp_BarCapacityID As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Tmp_Type_Info As Bar_Capacity_Info = Bar_Capacity(Tmp_BarCapacityID)
        '**************
        '# Draw List Stirrup
        Dim Xt As Decimal = Xo - B / 2 - 7 * SYS_D_TextH_SM
        ' The outline sits SYS_Bar_Ao1 plus SYS_Bar_Ao2 inside every face; Yb0 is its top and Yb1
        ' its bottom, since Y falls downward from Yo.
        Dim Xb0 As Decimal = Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Xb1 As Decimal = Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Yb0 As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Yb1 As Decimal = Yo - H + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Wb As Decimal = Xb1 - Xb0, Hb As Decimal = Yb0 - Yb1
        Dim Ymid As Decimal = (Yb0 + Yb1) / 2
        ' The value and parity of this side-bar count decide where the label leader crosses the
        ' section.
        Dim Tmp_No_A As Integer = Bar_Mid_Typical_Num(H / SYS_Draw_Scale_factor)
        '#####################
        Dim Tmp_Number As Integer = CInt(Int(Tmp_No_A / 2))
        Dim Tmp_Number_Remain As Integer = Tmp_No_A - 2 * Tmp_Number
        ' With an even count the leader is shifted half of this spacing below the centre, away
        ' from the two bars nearest mid-height.
        Dim H_Thep As Decimal = Round_10_Lower(H / (Tmp_No_A + 1))
        ' With no side bars the leader stays central unless added bars crowd one face. At an end
        ' section, top-only added bars push it down and bottom-only added bars push it up, each by
        ' half the cover plus 1.4 text heights. Elsewhere any bottom added bars push it up.
        If Tmp_No_A = 0 Then
            If End_Section Then
                If Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity > 0 And Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = 0 Then
                    Ymid = Yo - H / 2 - (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 - 1.4 * SYS_D_TextH_SM
                Else
                    If Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = 0 And Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                        Ymid = Yo - H / 2 + (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 + 1.4 * SYS_D_TextH_SM
                    End If
                End If
            Else
                If Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                    Ymid = Yo - H / 2 + (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 + 1.4 * SYS_D_TextH_SM
                End If
            End If
        Else
            ' An odd count puts a bar at mid-height; a single bar sends the leader 2.8 text
            ' heights below it, more bars send it 3.2 above.
            If Tmp_Number_Remain = 1 Then
                If Tmp_No_A = 1 Then
                    Ymid = Yo - H / 2 - 2.8 * SYS_D_TextH_SM
                Else
                    Ymid = Yo - H / 2 + 3.2 * SYS_D_TextH_SM
                End If
            Else
                Ymid = Yo - H / 2 - 0.5 * H_Thep + 3.2 * SYS_D_TextH_SM
            End If
        End If
        '**************
        Dim X0_Sub As Decimal, W_Sub As Decimal
        ' Places the sub-stirrup as a fraction of the width; with Wb = 300 and ID 4 it starts 75
        ' in and is 150 wide. ID 5 sets only a mid-width start, and unlisted IDs leave both values
        ' at zero.
        Select Case Tmp_BarCapacityID
            Case 3
                X0_Sub = Xb0 + Wb / 3
                W_Sub = Wb / 3
            Case 4
                X0_Sub = Xb0 + Wb / 4
                W_Sub = 2 * Wb / 4
            Case 5
                X0_Sub = Xb0 + Wb / 2
            Case 6
                X0_Sub = Xb0 + 2 * Wb / 5
                W_Sub = Wb / 5
            Case 7
                X0_Sub = Xb0 + 2 * Wb / 6
                W_Sub = 2 * Wb / 6
            Case 8
                X0_Sub = Xb0 + 3 * Wb / 8
                W_Sub = 2 * Wb / 8
        End Select
        '#####################
        If Tmp_BarCapacityID <> 0 Then
            ' ID 0 draws no outer stirrup; with type 4 a single C tie is then put at the centre
            ' Xo.
            Add_Stirrup_Main(Xb0, Yb0, Wb, Hb, True)
        End If
        Select Case Beam_Section_Total_Info.M_Stirrup.F_Type_ID
            Case 1, 2
                Add_Stirrup_Main(X0_Sub, Yb0, W_Sub, Hb, False)
            Case 3
                Add_Stirrup_Sub_U(X0_Sub, Yb0, W_Sub, Hb)
            Case 4
                ' ID 5 gives one C tie at mid-width; other non-zero IDs give a pair at both edges
                ' of the sub width.
                Select Case Tmp_BarCapacityID
                    Case 0
                        Add_Stirrup_Sub_C(Xo, Yb0, Hb, True)
                    Case 5
                        Add_Stirrup_Sub_C(X0_Sub, Yb0, Hb, True)
                    Case Else
                        Add_Stirrup_Sub_C(X0_Sub, Yb0, Hb, True)
                        Add_Stirrup_Sub_C(X0_Sub + W_Sub, Yb0, Hb, False)
                End Select
        End Select
        '5#Draw Text Stirrup
        Dim Tmp_Text As String
        ' End sections show spacing D_A1, other sections E_A2; "%%c" is the CAD text code for the
        ' diameter sign.
        If End_Section Then
            Tmp_Text = "%%c" & CStr(Tmp_Info.B_Fi) & SYS_MISC_ASymbol & CStr(Tmp_Info.D_A1)
        Else
            Tmp_Text = "%%c" & CStr(Tmp_Info.B_Fi) & SYS_MISC_ASymbol & CStr(Tmp_Info.E_A2)
        End If
        '*****LA_KHAC*****
        If Tmp_Info.F_Type_ID = 1 Then
            Tmp_Text = "2" + Tmp_Text
            Add_Line(Xt, Ymid, X0_Sub - SYS_Bar_Ao2, Ymid, LA_KHAC())
            Add_Stick(Xb0 - SYS_Bar_Ao2, Ymid)  '2008/02/22
            Add_Stick(X0_Sub - SYS_Bar_Ao2, Ymid)   '2008/02/22
        Else
            If Tmp_BarCapacityID = 0 Then
                Add_Line(Xt, Ymid, Xo - SYS_Bar_Ao2, Ymid, LA_KHAC())
                Add_Stick(Xo - SYS_Bar_Ao2, Ymid)
            Else
                Add_Line(Xt, Ymid, Xb0 - SYS_Bar_Ao2, Ymid, LA_KHAC())
                Add_Stick(Xb0 - SYS_Bar_Ao2, Ymid)
            End If
        End If
        Add_SoThep(Xt - SYS_D_TextH_SM, Ymid, Tmp_Info.A_Label)
        Add_Text_L_SMText(Xt + 0.4 * SYS_D_TextH_SM, Ymid + 0.32 * SYS_D_TextH_SM, Tmp_Text)
        '#####################################################
        'Draw Sub Stirrup Ex
        If Tmp_BarCapacityID = 0 Then Exit Sub
        ' The sub-stirrup label sits two text heights below the main one; type 1 gets none because
        ' its main label already counts both.
        Tmp_Text = "%%c" & CStr(SYS_STIRRUP_SUB_Fi) & SYS_MISC_ASymbol & CStr(SYS_STIRRUP_SUB_A)
        Select Case Tmp_Info.F_Type_ID
            Case 2, 3
                Add_Line(Xt, Ymid - 2 * SYS_D_TextH_SM, X0_Sub - SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM, LA_KHAC())
                Add_Stick(X0_Sub - SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM)
                Add_SoThep(Xt - SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM, Tmp_Info.H_Sub_Label)
                Add_Text_L_SMText(Xt + 0.4 * SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM + 0.32 * SYS_D_TextH_SM, Tmp_Text)
            Case 4
                If Tmp_BarCapacityID = 5 Then
                    Add_Line(Xt, Ymid - 2 * SYS_D_TextH_SM, X0_Sub - SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM, LA_KHAC())
                    Add_Stick(X0_Sub - SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM)
                    Add_SoThep(Xt - SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM, Tmp_Info.H_Sub_Label)
                    Add_Text_L_SMText(Xt + 0.4 * SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM + 0.32 * SYS_D_TextH_SM, Tmp_Text)
                Else
                    ' A C-tie pair gets the "2" count, and the leader runs past the right tie so
                    ' both edges carry a tick.
                    Tmp_Text = "2" + Tmp_Text
                    Add_Line(Xt, Ymid - 2 * SYS_D_TextH_SM, X0_Sub + W_Sub + SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM, LA_KHAC())
                    Add_Stick(X0_Sub - SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM)
                    Add_Stick(X0_Sub + W_Sub + SYS_Bar_Ao2, Ymid - 2 * SYS_D_TextH_SM)
                    Add_SoThep(Xt - SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM, Tmp_Info.H_Sub_Label)
                    Add_Text_L_SMText(Xt + 0.4 * SYS_D_TextH_SM, Ymid - 2 * SYS_D_TextH_SM + 0.32 * SYS_D_TextH_SM, Tmp_Text)
                End If
        End Select
    End Sub
End Module
