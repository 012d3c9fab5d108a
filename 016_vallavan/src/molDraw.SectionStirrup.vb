' Draws a beam cross-section's stirrups and their callouts for one section. It takes the section
' at (Xo, Yo) as its top-middle point, with B wide and H deep. First it picks the height for the
' callout text. Then it draws the outer stirrup, works out the span of any inner stirrup or ties
' from the bar layout id tBarCapa_ID, and draws the inner parts chosen by the stirrup type. Last
' it writes the leader lines, ticks, bar labels and spacing text. All positions come from the
' module-wide scale, bar cover and small text height values.
Imports System.Math
Imports sxcad.molFunc
Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_VAR
Partial Module molDraw
    'CAT VA VE THEP DAM
    Public Sub Draw_Section_Stirrup(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tSection_Stirrup As Stirrup_Serial_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim B, H As Decimal
        Dim Xo_Bar, Xk, X_Left, X_Right, Yo_Bar, Yk, tY, tX As Decimal
        ' Both indents use the same formula; if SYS_Bar_Ao * SYS_Draw_Scale is 50, each indent is
        ' 2, so the inner box sits 4 inside every edge.
        Dim First_Indent As Decimal = (SYS_Bar_Ao * SYS_Draw_Scale) / 25
        Dim Second_Indent As Decimal = (SYS_Bar_Ao * SYS_Draw_Scale) / 25
        Dim tStirup_Main As Section_Stirup_Info = tSection_Stirrup.B_Main_Stirrup
        Dim tStirup_Add As Section_Stirup_Info = tSection_Stirrup.C_Add_Stirrup
        ' B and H use SYS_Draw_Scale_factor, while the indents above use SYS_Draw_Scale.
        B = tSection.A_B * SYS_Draw_Scale_factor
        H = tSection.B_H * SYS_Draw_Scale_factor
        ' Every leader line starts here, which is 7 small text heights left of the section's left
        ' face.
        Dim Xo_Bar_Typical_Dim As Decimal = Xo - B / 2 - 7 * SYS_D_TextH_SM
        Dim TextString As String
        Dim Is_2row_Diameter_main_line As Boolean = False
        ' The inner box is inset by both indents on all four sides; tX and tY are its width and
        ' height.
        X_Left = Xo - B / 2 + First_Indent + Second_Indent
        X_Right = Xo + B / 2 - First_Indent - Second_Indent
        Yo_Bar = Yo - First_Indent - Second_Indent
        Yk = Yo - H + First_Indent + Second_Indent
        tX = X_Right - X_Left
        tY = Yo_Bar - Yk
        ' The middle-bar count comes from the unscaled depth; Remain is its parity, for example 3
        ' gives Half 1 and Remain 1.
        Dim N_Bar_Middle_Width As Integer = Return_Bar_Mid_Typical_Num(H / SYS_Draw_Scale_factor)
        Dim Half As Integer = Int(N_Bar_Middle_Width / 2)
        Dim Remain As Integer = N_Bar_Middle_Width - 2 * Half
        Dim tStep_Y As Decimal = Round_10_Lower(H / (N_Bar_Middle_Width + 1))
        '---------------------------------
        ' DIEM PHAN CANH DUONG SO THEP
        ' For Text TH
        '---------------------------------
        Dim Text_To_BarTopPoint As Decimal
        ' With no middle bars, the text sits just below mid-depth when only top bars exist, and
        ' just above it when only bottom bars exist; otherwise (Yo_Bar + Yk) / 2 reduces to Yo - H
        ' / 2, exactly mid-depth.
        If N_Bar_Middle_Width = 0 Then
            '----------------------
            If tBar.A_Top.C_KBar.C_Quantity > 0 And tBar.B_Bottom.C_KBar.C_Quantity = 0 Then
                Text_To_BarTopPoint = (Yo - H / 2 - (First_Indent + Second_Indent) / 2) - 1.4 * SYS_D_TextH_SM
            Else
                If tBar.A_Top.C_KBar.C_Quantity = 0 And tBar.B_Bottom.C_KBar.C_Quantity > 0 Then
                    Text_To_BarTopPoint = (Yo - H / 2 + (First_Indent + Second_Indent) / 2) + 1.4 * SYS_D_TextH_SM
                Else
                    Text_To_BarTopPoint = (Yo_Bar + Yk) / 2
                End If
            End If
            '---------------------------
        Else
            ' With one middle bar the text drops 2.8 text heights below mid-depth; with any other
            ' odd count it rises 3.2 text heights above it.
            If Remain = 1 Then
                'So Du 1
                If N_Bar_Middle_Width = 1 Then
                    Text_To_BarTopPoint = (Yo - H / 2) - 2.8 * SYS_D_TextH_SM
                Else
                    Text_To_BarTopPoint = (Yo - H / 2) + 3.2 * SYS_D_TextH_SM
                End If
            Else
                'So Du 0
                Text_To_BarTopPoint = (Yo - H / 2) - 0.5 * tStep_Y + 3.2 * SYS_D_TextH_SM
            End If
            ' Types 2 and 3 lift the main callout by 2 text heights, because their second callout
            ' is written 2 text heights below it.
            If tSection_Stirrup.A_Type_ID = 2 Or tSection_Stirrup.A_Type_ID = 3 Then Text_To_BarTopPoint += 2 * SYS_D_TextH_SM
        End If

        '-------------------------------
        ' Neu cong thep treo lon hon 1 
        '-------------------------------
        If tBar.A_Top.A_IBar.C_Quantity > 1 Then
            Call AddTH14(X_Left - First_Indent, Yo_Bar - tY - First_Indent, 0, 0, tX + 2 * First_Indent, tY + 2 * First_Indent, 0, General_Info.A_Label.Trim, General_Info.C_Quantity, CType(tStirup_Main.A_Label, String), tStirup_Main.B_Fi, 1, "MIVELIA.MBD.TCT.MB")
        Else
            Call AddTH3M(Xo, Yo_Bar - tY - First_Indent, 0, 0, 0, tY + 2 * First_Indent, B - 2 * SYS_Bar_Ao, 0, "R", General_Info.A_Label.Trim, General_Info.C_Quantity, CType(tStirup_Add.A_Label, String), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
        End If
        'Vẽ thanh giữa
        Select Case tBarCapa_ID
            '----- 1 HANG THEP GIUA ------------
            Case 3
                ' Xo_Bar is the left edge of the inner span and Xk its width; every listed case
                ' keeps the span centred in the inner box, for example case 4 runs from tX/4 to
                ' 3tX/4.
                Xo_Bar = X_Left + tX / 3
                Xk = tX / 3
                '----- 2 HANG THEP GIUA ------------
            Case 4
                Xo_Bar = X_Left + tX / 4
                Xk = tX / 2
            Case 5
                ' Case 5 leaves Xk at 0, so the span collapses to a single position at the centre.
                Xo_Bar = X_Left + tX / 2
            Case 6
                Xo_Bar = X_Left + (2 * tX) / 5
                Xk = tX / 5
                '----- 3 HANG THEP GIUA ------------
            Case 7
                ' For ids outside 3 to 20, Xo_Bar and Xk both stay 0.
                Xo_Bar = X_Left + (2 * tX) / 6
                Xk = (2 * tX) / 6
            Case 8
                Xo_Bar = X_Left + (3 * tX) / 8
                Xk = (2 * tX) / 8
            Case 9
                Xo_Bar = X_Left + (3 * tX) / 9
                Xk = (3 * tX) / 9
                '----- 4 HANG THEP GIUA ------------
            Case 10
                Xo_Bar = X_Left + (2 * tX) / 7
                Xk = (3 * tX) / 7
            Case 11
                Xo_Bar = X_Left + (3 * tX) / 10
                Xk = (4 * tX) / 10
            Case 12
                Xo_Bar = X_Left + (4 * tX) / 11
                Xk = (3 * tX) / 11
            Case 13
                Xo_Bar = X_Left + (4 * tX) / 12
                Xk = (4 * tX) / 12

                '----- 5 HANG THEP GIUA ------------
            Case 14
                Xo_Bar = X_Left + (4 * tX) / 13
                Xk = (5 * tX) / 13
            Case 15
                Xo_Bar = X_Left + (5 * tX) / 14
                Xk = (4 * tX) / 14
            Case 16
                Xo_Bar = X_Left + (5 * tX) / 15
                Xk = (5 * tX) / 15
            Case 17
                Xo_Bar = X_Left + (5 * tX) / 16
                Xk = (6 * tX) / 16
                '------ 6 HANG THEP GIUA
            Case 18
                Xo_Bar = X_Left + (6 * tX) / 17
                Xk = (5 * tX) / 17
            Case 19
                Xo_Bar = X_Left + (6 * tX) / 18
                Xk = (6 * tX) / 18
                '------------------------------
            Case 20
                Xo_Bar = X_Left + (6 * tX) / 19
                Xk = (7 * tX) / 19
        End Select
        'Diem dau--------------------
        Select Case tSection_Stirrup.A_Type_ID
            Case 1, 2
                ' Types 1 and 2 draw a closed inner stirrup around Xo_Bar to Xo_Bar + Xk, grown by
                ' SYS_Bar_Ao on each side. Type 2 with capa 0 has no inner stirrup.
                If tSection_Stirrup.A_Type_ID = 1 Or tBarCapa_ID <> 0 Then Call AddTH14(Xo_Bar - SYS_Bar_Ao, Yo_Bar - tY - SYS_Bar_Ao, 0, 0, Xk + 2 * SYS_Bar_Ao, tY + 2 * SYS_Bar_Ao, 0, General_Info.A_Label.Trim, _
                General_Info.C_Quantity, CType(tStirup_Main.A_Label, String), tStirup_Main.B_Fi, 1, "MIVELIA.MBD.TCT.MB")
            Case 3
                ' Type 3 hands the span and inner box height to Add_Stirrup_Sub_U, and only when
                ' tBarCapa_ID is not 0.
                If tBarCapa_ID <> 0 Then Call Add_Stirrup_Sub_U(Xo_Bar, Yo_Bar, Xk, tY)
            Case 4
                ' Type 4 draws one tie at the centre for capa 5, or two ties at both ends of the
                ' span for any other non-zero id.
                If tBarCapa_ID = 5 Then
                    Call AddTH3M(Xo_Bar, Yo_Bar - tY - First_Indent, 0, 0, 0, tY + 2 * First_Indent, B - 2 * SYS_Bar_Ao, 0, "R", General_Info.A_Label.Trim, General_Info.C_Quantity, CType(tStirup_Add.A_Label, String), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                ElseIf tBarCapa_ID <> 0 Then
                    Call AddTH3M(Xo_Bar, Yo_Bar - tY - First_Indent, 0, 0, 0, tY + 2 * First_Indent, B - 2 * SYS_Bar_Ao, 0, "R", General_Info.A_Label.Trim, General_Info.C_Quantity, CType(tStirup_Add.A_Label, String), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                    Call AddTH3M(Xo_Bar + Xk, Yo_Bar - tY - First_Indent, 0, 0, 0, tY + 2 * First_Indent, B - 2 * SYS_Bar_Ao, 0, "R", General_Info.A_Label.Trim, General_Info.C_Quantity, CType(tStirup_Add.A_Label, String), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                End If
        End Select
        '---------------
        ' DAU CHAM MA
        '----------------
        'VE CHI THI THEP

        If tSection_Stirrup.A_Type_ID = 1 Then
            ' The label is "2", the diameter, SYS_MISC_ASymbol and the first spacing rounded; only
            ' the first two entries of C_A1 are read.
            TextString = "2%%c" & tStirup_Main.B_Fi & SYS_MISC_ASymbol & Math.Round(tStirup_Main.C_A1(0))
            If tStirup_Main.C_A1.Count > 1 Then
                TextString = TextString & " (" & Math.Round(tStirup_Main.C_A1(1)) & ")"
                ' A second spacing switches the text to the width-factor 0.55 call so the longer
                ' string fits.
                Is_2row_Diameter_main_line = True
            End If
            ' The type 1 leader runs from the start point to just left of the inner stirrup, with
            ' ticks on the outer stirrup and the inner stirrup.
            Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint, Xo_Bar - Second_Indent, Text_To_BarTopPoint, LA_KHAC)
            Call Add_Stick(X_Left - Second_Indent, Text_To_BarTopPoint)
            Call Add_Stick(Xo_Bar - Second_Indent, Text_To_BarTopPoint)
            Call Add_SoThep(Xo_Bar_Typical_Dim - SYS_D_TextH_SM, Text_To_BarTopPoint, tStirup_Main.A_Label)
            If Is_2row_Diameter_main_line = False Then
                Add_Text_L_SMText(Xo_Bar_Typical_Dim + 0.4 * SYS_D_TextH_SM, Text_To_BarTopPoint + 0.32 * SYS_D_TextH_SM, TextString)
            Else
                Add_Text_L_SMText_With_WF(Xo_Bar_Typical_Dim + 0.4 * SYS_D_TextH_SM, Text_To_BarTopPoint + 0.32 * SYS_D_TextH_SM, TextString, CDec(0.55))
            End If
        Else
            '------- Ve chi thi thep  
            TextString = "%%c" & tStirup_Main.B_Fi & SYS_MISC_ASymbol & Math.Round(tStirup_Main.C_A1(0))
            If tStirup_Main.C_A1.Count > 1 Then
                TextString = TextString & " (" & Math.Round(tStirup_Main.C_A1(1)) & ")"
                Is_2row_Diameter_main_line = True
            End If
            ' Other types end the leader at the outer stirrup when there is an inner layout, else
            ' at the section centre line.
            If tBarCapa_ID <> 0 Then
                Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint, X_Left - Second_Indent, Text_To_BarTopPoint, LA_KHAC)
                Call Add_Stick(X_Left - Second_Indent, Text_To_BarTopPoint)
            Else
                Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint, (Xo) - Second_Indent, Text_To_BarTopPoint, LA_KHAC)
                Call Add_Stick((Xo) - Second_Indent, Text_To_BarTopPoint)
            End If
            Call Add_SoThep(Xo_Bar_Typical_Dim - SYS_D_TextH_SM, Text_To_BarTopPoint, tStirup_Main.A_Label)
            If Is_2row_Diameter_main_line = False Then
                Add_Text_L_SMText(Xo_Bar_Typical_Dim + 0.4 * SYS_D_TextH_SM, Text_To_BarTopPoint + 0.32 * SYS_D_TextH_SM, TextString)
            Else
                Add_Text_L_SMText_With_WF(Xo_Bar_Typical_Dim + 0.4 * SYS_D_TextH_SM, Text_To_BarTopPoint + 0.32 * SYS_D_TextH_SM, TextString, CDec(0.55))
            End If
            '-------------------------------------------
            If tSection_Stirrup.A_Type_ID <> 5 And tBarCapa_ID <> 0 Then
                TextString = "%%c" & SYS_STIRRUP_SUB_Fi & SYS_MISC_ASymbol & SYS_STIRRUP_SUB_A 'kí hiệu f8a150
                Select Case tSection_Stirrup.A_Type_ID
                    Case 2, 3
                        Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, Xo_Bar - Second_Indent, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, LA_KHAC)
                        Call Add_Stick(Xo_Bar - Second_Indent, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM)
                    Case 4
                        If tBarCapa_ID = 5 Then
                            ' For the single centre tie the leader stops a fixed 15 drawing units
                            ' past Xo_Bar - Second_Indent; this offset does not scale.
                            Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, (Xo_Bar - Second_Indent) + 15, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, LA_KHAC)
                            Call Add_Stick((Xo_Bar - Second_Indent) + 15, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM)
                        Else
                            ' Two ties give the "2" prefix, a leader reaching past the right tie,
                            ' and a tick at each tie.
                            TextString = "2" & TextString
                            Call Add_Line(Xo_Bar_Typical_Dim, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, (Xo_Bar + Xk) + Second_Indent, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, LA_KHAC)
                            Call Add_Stick((Xo_Bar - Second_Indent), Text_To_BarTopPoint - 2 * SYS_D_TextH_SM)
                            Call Add_Stick((Xo_Bar + Xk) + Second_Indent, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM)
                        End If
                End Select
                ' For a type other than 2, 3 or 4, no second leader is drawn, but this text and
                ' the label are still written.
                Call Add_Text_L_SMText(Xo_Bar_Typical_Dim + 0.4 * SYS_D_TextH_SM, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM + 0.32 * SYS_D_TextH_SM, TextString)
                Call Add_SoThep(Xo_Bar_Typical_Dim - SYS_D_TextH_SM, Text_To_BarTopPoint - 2 * SYS_D_TextH_SM, tStirup_Add.A_Label)
            End If
        End If
    End Sub
End Module
