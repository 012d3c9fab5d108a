' Draws reinforcement annotations on a beam cross-section whose centre is at Xo and whose top edge
' is at Yo, with the bottom edge at Yo - H after scaling. Both routines read the shared
' Beam_Section_Total_Info record, the SYS_ cover and text-height settings, and the Bar_Capacity
' row picked by Q_BarCapacity_ID. Every label is placed at Xso, seven small text heights left of
' the section's left face. Draw_SB_Add_Bottom_K_Bar marks the added bottom bars with one tick per
' bar plus a single leader and label. Draw_SB_CONKE draws a leader, a label and an Add_CONKE call
' near the top and bottom inner cover lines; neither routine calls the other, so any order between
' them is up to the caller.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Partial Module molDraw
    ''' <summary>
    ''' Each bar is drawn as an Add_SNode at its position plus a short diagonal running 0.5*Bar_D
    ''' left and Bar_D up, so every tick ends on the row Yin + Bar_D where the shared leader runs.
    ''' </summary>
    Public Sub Draw_SB_Add_Bottom_K_Bar(ByVal Xo As Decimal, Yo As Decimal, ByVal End_Section As Boolean)

        Dim B As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor

        Dim QN As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID

        Dim Bar_Cap As Bar_Capacity_Info = Bar_Capacity(QN)

        Dim Bar_N_K As Bar_Main_Info
        Bar_N_K = Beam_Section_Total_Info.I_Bar_Add_Bottom_K
        ' Xin and Xax are the leftmost and rightmost bar centres, inset from each face by both
        ' cover values; Yin sits one MD_N above the bottom cover line.
        Dim Xin As Decimal = Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Xax As Decimal = Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Yin As Decimal = Yo - H + SYS_Bar_Ao1 + SYS_Bar_Ao2 + mdl_Thep_Dam.MD_N
        Dim N As Integer
        Dim Bar_D As Decimal = mdl_Thep_Dam.MD_N
        Dim Xso As Decimal
        Xso = Xo - B / 2 - 7 * SYS_D_TextH_SM
        'Vẽ thép lồng đáy
        Dim Bar_TD As Decimal
        ' With no bars nothing is drawn, not even the label.
        If Bar_N_K.C_Quantity < 1 Then Exit Sub
        ' QN 0 draws a single tick at the section centre and leaves Bar_TD at zero, which the
        ' Select below never reads because it has no Case 0.
        If QN = 0 Then
            Call Add_SNode(Xo, Yin)
            Add_Line(Xo, Yin, Xo - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
        Else
            Call Add_SNode(Xin, Yin)
            Add_Line(Xin, Yin, Xin - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
            Call Add_SNode(Xax, Yin)
            Add_Line(Xax, Yin, Xax - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
            ' Bar_TD is the pitch of a grid of A_Capacity evenly spaced slots from Xin to Xax; for
            ' example, a capacity of 5 over a 200-unit span gives 50, so slot k sits at Xin + k*50
            ' and slot 4 is Xax.
            Bar_TD = (Xax - Xin) / (Bar_Cap.A_Capacity - 1)
        End If
        ' The two end slots are already drawn, so each case adds only inner slots, and only for
        ' the quantities it lists; any other quantity or QN keeps just the two end ticks.
        Select Case QN
            Case 1
                ' Fills consecutive slots 1 to C_Quantity-2, so a quantity of 4 gives ticks at
                ' slots 0, 1, 2 and Xax; a quantity below 3 runs no iterations.
                For N = 1 To Bar_N_K.C_Quantity - 2
                    Call Add_SNode(Xin + N * Bar_TD, Yin)
                    Add_Line(Xin + N * Bar_TD, Yin, Xin + N * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                Next
            Case 2, 3
                If Bar_N_K.C_Quantity = 4 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                End If
            Case 4, 5
                ' Quantity 3 adds only slot 2, quantity 4 adds slots 1 and 3, and quantity 5 adds
                ' slots 1 to 3.
                If Bar_N_K.C_Quantity = 3 Then
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
                If Bar_N_K.C_Quantity = 4 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
                If Bar_N_K.C_Quantity = 5 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
            Case 6
                ' Quantity 4 here uses slots 2 and 3, and quantity 6 fills slots 1 to 4.
                If Bar_N_K.C_Quantity = 4 Then
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
                If Bar_N_K.C_Quantity = 6 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 4 * Bar_TD, Yin)
                    Add_Line(Xin + 4 * Bar_TD, Yin, Xin + 4 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
            Case 7
                ' Quantity 4 skips slot 3 and ticks slots 2 and 4; quantity 7 fills slots 1 to 5.
                If Bar_N_K.C_Quantity = 4 Then
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 4 * Bar_TD, Yin)
                    Add_Line(Xin + 4 * Bar_TD, Yin, Xin + 4 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If

                If Bar_N_K.C_Quantity = 7 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)
                    Call Add_SNode(Xin + 4 * Bar_TD, Yin)
                    Add_Line(Xin + 4 * Bar_TD, Yin, Xin + 4 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 5 * Bar_TD, Yin)
                    Add_Line(Xin + 5 * Bar_TD, Yin, Xin + 5 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
            Case 8
                ' Quantity 4 ticks slots 3 and 5, either side of slot 4; quantity 9 fills slots 1
                ' to 7.
                If Bar_N_K.C_Quantity = 4 Then
                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 5 * Bar_TD, Yin)
                    Add_Line(Xin + 5 * Bar_TD, Yin, Xin + 5 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If
                If Bar_N_K.C_Quantity = 9 Then
                    Call Add_SNode(Xin + Bar_TD, Yin)
                    Add_Line(Xin + Bar_TD, Yin, Xin + Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 2 * Bar_TD, Yin)
                    Add_Line(Xin + 2 * Bar_TD, Yin, Xin + 2 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 3 * Bar_TD, Yin)
                    Add_Line(Xin + 3 * Bar_TD, Yin, Xin + 3 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 4 * Bar_TD, Yin)
                    Add_Line(Xin + 4 * Bar_TD, Yin, Xin + 4 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 5 * Bar_TD, Yin)
                    Add_Line(Xin + 5 * Bar_TD, Yin, Xin + 5 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 6 * Bar_TD, Yin)
                    Add_Line(Xin + 6 * Bar_TD, Yin, Xin + 6 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                    Call Add_SNode(Xin + 7 * Bar_TD, Yin)
                    Add_Line(Xin + 7 * Bar_TD, Yin, Xin + 7 * Bar_TD - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

                End If

        End Select
        ' The leader runs from the label anchor left of the section to the top of the rightmost
        ' tick, so it joins every tick; QN 0's only tick is the centre one.
        Add_Line(Xso, Yin + Bar_D, If(QN = 0, Xo, Xax) - 0.5 * Bar_D, Yin + Bar_D, LA_KHAC)

        ' "%%c" is the AutoCAD control code for the diameter symbol, so the text reads quantity,
        ' diameter sign, then B_Fi, and it sits 0.32 text heights above the leader.
        Call Add_Text_L_SMText(Xso + 0.4 * SYS_D_TextH_SM, Yin + Bar_D + 0.32 * SYS_D_TextH_SM, CStr(Bar_N_K.C_Quantity) & "%%c" & CStr(Bar_N_K.B_Fi))
        ' The bar label is placed one text height left of the leader's start, on the leader's row.
        Add_SoThep(Xso - SYS_D_TextH_SM, Yin + Bar_D, Bar_N_K.A_Label)
    End Sub
    ''' <summary>
    ''' The top and bottom blocks are independent: the top one needs at least three H_Bar_Add_Top_K
    ''' bars and End_Section true, while the bottom one needs only at least three I_Bar_Add_Bottom_K
    ''' bars.
    ''' </summary>
    Public Sub Draw_SB_CONKE(ByVal Xo As Decimal, Yo As Decimal, ByVal End_Section As Boolean)
        Dim B As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim QN As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Xso As Decimal = Xo - B / 2 - 7 * SYS_D_TextH_SM
        Dim Bar_Cap As Bar_Capacity_Info = Bar_Capacity(QN)
        ' Xci is where the diagonal leader reaches the bar line; capacities 4, 6 and 8 use the
        ' centre Xo, and all others keep the 0.8*SYS_Bar_Ao1 shift to the left.
        Dim Xci As Decimal = Xo - 0.8 * SYS_Bar_Ao1
        Select Case Bar_Cap.A_Capacity
            Case 4, 6, 8
                Xci = Xo
            Case 5, 7, 9
                Xci = Xo - 0.8 * SYS_Bar_Ao1
        End Select
        ' Yci and Yson are the top and bottom inner cover lines.
        Dim Yci As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Yson As Decimal = Yo - H + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Bar_D As Decimal
        Dim CONKE As Bar_Main_Info
        CONKE = Beam_Section_Total_Info.P_CONKE
        Dim Content As String
        ' Content is shared by both labels, so the top and bottom texts are identical.
        Content = "%%c" & CStr(SYS_CONKE_Fi) & SYS_MISC_ASymbol & CStr(SYS_CONKE_A1)
        ' This condition reads as: draw the top block only when End_Section is true and there are
        ' at least three top added bars.
        If Not (Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity < 3 Or End_Section = False) Then
            If End_Section = True Then
                ' Bar_D here is the leader's height above Yci, not a bar size; with top M bars
                ' present it is two text heights taller, e.g. covers summing to 30 and a text
                ' height of 2.5 give 43 instead of 38.
                If Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity > 0 Then
                    Bar_D = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 5.2 * SYS_D_TextH_SM
                Else
                    Bar_D = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
                End If

            Else
                Bar_D = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
            End If
            ' The horizontal leader stops at Xci - 0.5*Bar_D, so a taller offset also moves the
            ' bend further left, and the diagonal then drops to just right of Xci at Yci - 0.28
            ' text heights.
            Add_Line(Xso, Yci + Bar_D, Xci - 0.5 * Bar_D, Yci + Bar_D, LA_KHAC)
            Add_Line(Xci - 0.5 * Bar_D, Yci + Bar_D, Xci + 0.14 * SYS_D_TextH_SM, Yci - 0.28 * SYS_D_TextH_SM, LA_KHAC)
            Call Add_Text_L_SMText(Xso + 0.4 * SYS_D_TextH_SM, Yci + Bar_D + 0.32 * SYS_D_TextH_SM, Content)
            Add_SoThep(Xso - SYS_D_TextH_SM, Yci + Bar_D, CONKE.A_Label)
            ' The two points passed span the inner width widened by 0.16 text heights on each
            ' side, in a band from 0.28 to 0.52 text heights below Yci; the band's upper edge is
            ' where the leader ends.
            Call Add_CONKE(Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, Yci - 0.28 * SYS_D_TextH_SM, Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, Yci - 0.52 * SYS_D_TextH_SM)
        End If
        ' This exit sits after the top block, so the top annotation is still drawn when there are
        ' fewer than three bottom bars.
        If Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity < 3 Then Exit Sub
        If End_Section = True Then
            Bar_D = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
        Else
            Bar_D = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM
        End If

        ' This mirrors the top block about the bar line: the leader sits Bar_D below Yson and its
        ' diagonal rises to Yson + 0.28 text heights.
        Add_Line(Xso, Yson - Bar_D, Xci - 0.5 * Bar_D, Yson - Bar_D, LA_KHAC)
        Add_Line(Xci - 0.5 * Bar_D, Yson - Bar_D, Xci + 0.14 * SYS_D_TextH_SM, Yson + 0.28 * SYS_D_TextH_SM, LA_KHAC)
        Call Add_Text_L_SMText(Xso + 0.4 * SYS_D_TextH_SM, Yson - Bar_D + 0.32 * SYS_D_TextH_SM, Content)
        Add_SoThep(Xso - SYS_D_TextH_SM, Yson - Bar_D, CONKE.A_Label)

        ' The band runs from 0.28 to 0.52 text heights above Yson, and its lower edge meets the
        ' leader's end.
        Call Add_CONKE(Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2 - 0.16 * SYS_D_TextH_SM, Yson + 0.28 * SYS_D_TextH_SM, Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2 + 0.16 * SYS_D_TextH_SM, Yson + 0.52 * SYS_D_TextH_SM)
    End Sub
End Module
