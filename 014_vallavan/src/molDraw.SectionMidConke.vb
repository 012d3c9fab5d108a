' Adds the drawing entities for a section's middle bar layers, its CONKE cross pieces and its
' title, through shared helpers such as Add_SNode, Add_Line, Add_SoThep and Add_Text_L_SMText.
' Positions come from the section's A_B and B_H scaled by SYS_Draw_Scale_factor, inset by the
' covers SYS_Bar_Ao1 and SYS_Bar_Ao2, and spaced in multiples of SYS_D_TextH_SM. Both drawing
' methods take Yo as the section's top edge, with y growing upward. Each callout runs along a
' leader that starts at a column seven small text heights left of the section, and its label
' bubbles step further left from there.
Imports sxcad.molDraw_ORG
Partial Module molDraw

#Region "AutoBar"
    ''' <summary>
    ''' Draws layC rows, each a pair of bar nodes joined by Add_Stirrup_Typical, centred on mid
    ''' height, then adds bar and stirrup callouts and a vertical tie line at Xo. Nothing is drawn
    ''' when layC is zero or less.
    ''' </summary>
    Public Sub Draw_Section_Bar_Typical_Mid(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal SectionID As Integer)
        Dim tSection_Serial As Section_Serial_Info = Section_List(SectionID)
        Dim secW As Decimal = tSection_Serial.A_Section.A_B * SYS_Draw_Scale_factor
        Dim secH As Decimal = tSection_Serial.A_Section.B_H * SYS_Draw_Scale_factor
        ' X1 is the left end of every leader line, and text and bubbles are placed relative to it.
        Dim X1 As Decimal = Xo - secW / 2 - 7 * SYS_D_TextH_SM
        Dim x2 As Decimal = Xo - secW / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim x3 As Decimal = Xo + secW / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim y As Decimal = Yo - secH / 2
        Dim layC As Integer = tSection_Serial.E_Bar_Typical_Mid.C_Layer_Quantity
        ' Splits the row count into pairs mirrored about mid height plus at most one centre row.
        ' For layC = 3 this gives 1 pair and 1 single; for layC = 4 it gives 2 pairs and 0
        ' singles.
        Dim layC_Pair As Integer = Int(layC / 2)
        Dim layC_Single As Integer = layC - layC_Pair * 2
        ' Row pitch is H divided into layC + 1 gaps before Round_10_Lower is applied. For a scaled
        ' H of 600 and layC = 3 this is 600 / 4 = 150.
        Dim dimY As Decimal = Round_10_Lower(secH / (layC + 1))
        If layC > 0 Then
            ' With an odd count, one row sits exactly at mid height and the pairs sit at whole
            ' multiples of dimY above and below it.
            If layC_Single = 1 Then
                Add_SNode(x2, Y) : Add_SNode(x3, Y)
                Add_Stirrup_Typical(x2, Y, x3 - x2)
                For i = 1 To layC_Pair
                    Add_SNode(x2, Y + i * dimY) : Add_SNode(x3, Y + i * dimY)
                    Add_Stirrup_Typical(x2, Y + i * dimY, x3 - x2) '2 thanh cung tich
                    Add_SNode(x2, Y - i * dimY) : Add_SNode(x3, Y - i * dimY)
                    Add_Stirrup_Typical(x2, Y - i * dimY, x3 - x2) '2 thanh cung tich
                Next
                Dim TextDraw As String = "2%%c" & SYS_Bar_Typical_Mid_Fi
                Dim dimInt As Decimal = 0.8 * SYS_D_TextH_SM
                ' Both diagonals go from the centre row's bar nodes down-left to a horizontal
                ' leader dimInt below that row. The leader carries the "2%%c" bar text, which
                ' counts the two nodes per row.
                Add_Line(x2, Y, x2 - 0.5 * dimInt, Y - dimInt, "LA.KHAC") 'Top Left dimLine
                Add_Line(x3, Y, x3 - 0.5 * dimInt, Y - dimInt, "LA.KHAC") 'Top Left dimLine
                Add_Line(X1, Y - dimInt, x3 - 0.5 * dimInt, Y - dimInt, "LA.KHAC") 'Top Left dimLine

                ' Each bar label gets a bubble, spaced two small text heights apart and moving
                ' left from X1.
                For i = 0 To tSection_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count - 1
                    Dim dimText As Decimal = X1 - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * i
                    Add_SoThep(dimText, Y - dimInt, tSection_Serial.E_Bar_Typical_Mid.A_Bar_Label(i)) 'Them so thep
                Next
                Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, Y - dimInt + 0.32 * SYS_D_TextH_SM, TextDraw) 'Text 2/22F16



                ' The count prefix appears only when more than one row exists. A single stirrup is
                ' labelled by diameter and spacing alone.
                If layC > 1 Then
                    TextDraw = layC & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
                Else
                    TextDraw = "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
                End If
                ' The stirrup callout sits 1.2 text heights above the centre row, opposite the bar
                ' callout, so the two texts do not overlap.
                dimInt = 1.2 * SYS_D_TextH_SM
                Add_Line(X1, Y + dimInt, Xo, Y + dimInt, "LA.KHAC") 'mid left dimLine
                For i = 0 To tSection_Serial.E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1
                    Dim dimText As Decimal = X1 - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * i
                    Add_SoThep(dimText, Y + dimInt, tSection_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(i)) 'Them so thep
                Next
                Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, Y + dimInt + 0.32 * SYS_D_TextH_SM, TextDraw) 'Text layC2/22F16

                ' With one row, the tie line drops from the stirrup leader to that row. Otherwise
                ' it spans from the top pair to the bottom pair, with a stick at each end.
                If layC = 1 Then
                    Add_Line(Xo, Y + dimInt, Xo, Y + SYS_Bar_Ao2, "LA.KHAC") 'left dimLine
                    Add_Stick(Xo, Y + SYS_Bar_Ao2)
                Else
                    'te de
                    Add_Line(Xo, Y + dimY * layC_Pair + SYS_Bar_Ao2, Xo, Y - dimY * layC_Pair + SYS_Bar_Ao2, "LA.KHAC") 'left dimLine
                    Add_Stick(Xo, Y + dimY * layC_Pair + SYS_Bar_Ao2)
                    Add_Stick(Xo, Y - dimY * layC_Pair + SYS_Bar_Ao2)
                End If
            Else
                ' With an even count, rows sit at half-pitch offsets, ±0.5, ±1.5 … times dimY, so
                ' no row lies at mid height. For layC = 4 and dimY = 150 the rows are at ±75 and
                ' ±225.
                For i = 1 To layC_Pair
                    Add_SNode(x2, Y + dimY * (i - 0.5)) : Add_SNode(x3, Y + dimY * (i - 0.5))
                    Add_Stirrup_Typical(x2, Y + dimY * (i - 0.5), x3 - x2) '2 thanh cung tich
                    Add_SNode(x2, Y - dimY * (i - 0.5)) : Add_SNode(x3, Y - dimY * (i - 0.5))
                    Add_Stirrup_Typical(x2, Y - dimY * (i - 0.5), x3 - x2) '2 thanh cung tich
                Next
                ' Here dimText is the callout string, so the loops below name their coordinate
                ' dimText1 to avoid clashing with it in the same block.
                Dim dimText As String = "2%%c" & SYS_Bar_Typical_Mid_Fi
                Dim dimInt As Decimal = 0.8 * SYS_D_TextH_SM
                ' Callouts hang from the row just below mid height, at Y − 0.5·dimY, since there
                ' is no centre row.
                Add_Line(x2, Y - dimY * 0.5, x2 - 0.5 * dimInt, Y - dimY * 0.5 - dimInt, "LA.KHAC") 'left dimLine
                Add_Line(x3, Y - dimY * 0.5, x3 - 0.5 * dimInt, Y - dimY * 0.5 - dimInt, "LA.KHAC") 'left dimLine
                Add_Line(X1, Y - dimY * 0.5 - dimInt, x3 - 0.5 * dimInt, Y - dimY * 0.5 - dimInt, "LA.KHAC") 'Top Left dimLine

                For i = 0 To tSection_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count - 1
                    Dim dimText1 As Decimal = X1 - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * i
                    Add_SoThep(dimText1, Y - dimY * 0.5 - dimInt, tSection_Serial.E_Bar_Typical_Mid.A_Bar_Label(i)) 'Them so thep
                Next
                Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, Y - dimY * 0.5 - dimInt + 0.32 * SYS_D_TextH_SM, dimText) 'Text 2/22F16

                ' An even count is always at least 2, so the count prefix is always included.
                dimText = layC & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
                dimInt = 1.2 * SYS_D_TextH_SM
                Add_Line(X1, Y - dimY * 0.5 + dimInt, Xo, Y - dimY * 0.5 + dimInt, "LA.KHAC") 'left dimLine
                For i = 0 To tSection_Serial.E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1
                    Dim dimText1 As Decimal = X1 - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * i
                    Add_SoThep(dimText1, Y - dimY * 0.5 + dimInt, tSection_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(i)) 'Them so thep
                Next
                Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, Y - dimY * 0.5 + dimInt + 0.32 * SYS_D_TextH_SM, dimText) 'Text layC2/22F16

                'te de
                Add_Line(Xo, Y + dimY * (layC_Pair - 0.5) + SYS_Bar_Ao2, Xo, Y - dimY * (layC_Pair - 0.5) + SYS_Bar_Ao2, "LA.KHAC") 'left dimLine
                ' Sticks mark the outermost rows at ±(layC_Pair − 0.5)·dimY, each shifted by
                ' SYS_Bar_Ao2.
                Add_Stick(Xo, Y + dimY * (layC_Pair - 0.5) + SYS_Bar_Ao2)
                Add_Stick(Xo, Y - dimY * (layC_Pair - 0.5) + SYS_Bar_Ao2)
            End If
        End If
    End Sub
#End Region

#Region "AutoBar"
    ''' <summary>
    ''' Draws up to two top and two bottom CONKE pieces spanning the inner bar width. Only A_Top and
    ''' C_Bottom get a leader, a text and a label bubble.
    ''' </summary>
    Public Sub Draw_Section_CONKE(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection_Serial As Section_Serial_Info, ByVal tBarCapa_ID As Integer)
        Dim tSection As Section_Info = tSection_Serial.A_Section
        Dim secW As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim secH As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        Dim x1 As Decimal = Xo - secW / 2 - 7 * SYS_D_TextH_SM
        Dim tCapa As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim x2 As Decimal = Xo - 0.8 * SYS_Bar_Ao1

        ' Capacities 4, 6, 8 and 10 aim the leader tip at the centre line. Any other value keeps
        ' the tip shifted left by 0.8·SYS_Bar_Ao1.
        Select Case tCapa.A_Capacity
            Case 4, 6, 8, 10
                x2 = Xo
            Case 5, 7, 9
                x2 = Xo - 0.8 * SYS_Bar_Ao1
        End Select
        ' y1 and y2 are the top and bottom bar rows, each inset from its face by both covers.
        Dim y1 As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim y2 As Decimal = Yo - secH + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim layC As Decimal
        Dim tCONKE_Serial As CONKE_Section_Serial_Info = tSection_Serial.F_CONKE
        Dim tBar_Info As Section_Bar_Info = tSection_Serial.C_Bar
        Dim TextDraw As String = "%%c" & SYS_CONKE_Fi & SYS_MISC_ASymbol & SYS_CONKE_A1
        If tCONKE_Serial.A_Top.B_Status = True Then
            ' layC is reused here as the leader's vertical offset from the bar row. It grows by
            ' two text heights for each of the main bar and K3 bar groups present, so this callout
            ' clears theirs. With a text height of 2.5, covers summing to 30 and both groups
            ' present, the offset is 30 + 8 + 10 = 48.
            layC = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
            If tBar_Info.A_Top.B_MBar.C_Quantity > 0 Then layC += 2 * SYS_D_TextH_SM
            If tBar_Info.A_Top.D_K3Bar.C_Quantity > 0 Then layC += 2 * SYS_D_TextH_SM
            ' The horizontal leader ends at x2 − 0.5·layC, and a diagonal then runs to the piece's
            ' edge at x2. The horizontal part therefore shortens as the offset grows.
            Add_Line(X1, y1 + layC, x2 - 0.5 * layC, y1 + layC, "LA.KHAC") 'Mach truc X
            Add_Line(x2 - 0.5 * layC, y1 + layC, x2 + 0.14 * SYS_D_TextH_SM, y1 - 0.28 * SYS_D_TextH_SM, "LA.KHAC") 'Mach truc X
            Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, y1 + layC + 0.32 * SYS_D_TextH_SM, TextDraw) 'Text 2/22F16
            Add_SoThep(X1 - SYS_D_TextH_SM, y1 + layC, tCONKE_Serial.A_Top.A_Label) 'Them so thep

            ' The piece extends 0.16 text heights beyond each inner bar line. It spans 0.28 to
            ' 0.52 text heights below the top row.
            Add_CONKE(Xo - secW / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, y1 - 0.28 * SYS_D_TextH_SM, Xo + secW / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, y1 - 0.52 * SYS_D_TextH_SM)
        End If
        ' The second top piece repeats the first 0.8 text heights lower, without any callout.
        If tCONKE_Serial.B_Top2.B_Status = True Then
            Add_CONKE(Xo - secW / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, y1 - 1.08 * SYS_D_TextH_SM, Xo + secW / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, y1 - 1.32 * SYS_D_TextH_SM)
        End If
        ' Mirrors the top case: offsets are subtracted from y2, and the piece sits above the
        ' bottom row.
        If tCONKE_Serial.C_Bottom.B_Status = True Then
            layC = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
            If tBar_Info.B_Bottom.B_MBar.C_Quantity > 0 Then layC += 2 * SYS_D_TextH_SM
            If tBar_Info.B_Bottom.D_K3Bar.C_Quantity > 0 Then layC += 2 * SYS_D_TextH_SM
            Add_Line(X1, y2 - layC, x2 - 0.5 * layC, y2 - layC, "LA.KHAC") 'Mach truc X
            Add_Line(x2 - 0.5 * layC, y2 - layC, x2 + 0.14 * SYS_D_TextH_SM, y2 + 0.28 * SYS_D_TextH_SM, "LA.KHAC") 'Mach truc X
            Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, y2 - layC + 0.32 * SYS_D_TextH_SM, TextDraw) 'Text 2/22F16
            Add_SoThep(X1 - SYS_D_TextH_SM, y2 - layC, tCONKE_Serial.C_Bottom.A_Label) 'Them so thep

            Add_CONKE(Xo - secW / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, y2 + 0.28 * SYS_D_TextH_SM, Xo + secW / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, y2 + 0.52 * SYS_D_TextH_SM)
        End If
        If tCONKE_Serial.D_Bottom2.B_Status = True Then
            Add_CONKE(Xo - secW / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, y2 + 1.08 * SYS_D_TextH_SM, Xo + secW / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, y2 + 1.32 * SYS_D_TextH_SM)
        End If
    End Sub
#End Region

#Region "Draw Section"
    ''' <summary>
    ''' Writes the underlined title "MC n-n", centred at Xo below the section on layer LA.TEXT.MC.
    ''' </summary>
    Public Sub Draw_Section_Name(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal SectionID As Integer)
        Dim tString As String = "%%uMC " & SectionID & "-" & SectionID
        Dim dimY As Decimal
        ' The drop uses (D_Dy − B_H) scaled, minus four DimFoot1, minus one large text height.
        ' When axis labels are enabled it subtracts three large text heights instead, leaving room
        ' for them.
        If General_Info.E_Axis_Label.B_Enable = False Then
            dimY = Yo + (tSection.D_Dy - tSection.B_H) * SYS_Draw_Scale_factor - 4 * SYS_D_DimFoot1 - SYS_D_TextH_BIG
        Else
            dimY = Yo + (tSection.D_Dy - tSection.B_H) * SYS_Draw_Scale_factor - 4 * SYS_D_DimFoot1 - 3 * SYS_D_TextH_BIG
        End If

        Add_Text_M_BIGText_With_Layer(Xo, dimY, tString, "LA.TEXT.MC")
    End Sub
#End Region
End Module
