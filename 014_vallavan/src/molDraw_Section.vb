' Draws the extra top reinforcement bars of a beam cross-section, with leader lines and a label,
' when End_Section is True and at least one bar is set. Width, bar quantity, diameter, label and a
' layout ID come from the shared molSYS_VAR.Beam_Section_Total_Info. Each bar position gets a node
' from molDraw_ORG.Add_SNode and a short leader slanting down-left on layer "LA.KHAC". All leaders
' end on one horizontal line that carries the text. Positions are evenly spaced slots between the
' covered faces, counted from the Bar_Capacity entry for the layout ID; which inner slots are
' filled is hard-coded per ID and quantity.
Partial Module molDraw
    Public Sub Draw_SB_Add_Top_K_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        ' Section width is scaled into drawing units here; the bar span and the left text offset
        ' below are both derived from it.
        Dim a_Scaled As Decimal = molSYS_VAR.Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim b_Scaled As Decimal = molSYS_VAR.Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        ' The layout ID chooses both the slot count, through Bar_Capacity, and the Select Case
        ' branch below. It is read before the early exit, so the Bar_Capacity lookup runs even
        ' when nothing is drawn.
        Dim Capacity_ID As Integer = molSYS_VAR.Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Bar_Cap As Bar_Capacity_Info = Bar_Capacity(Capacity_ID)

        Dim H_Bar As Bar_Main_Info = molSYS_VAR.Beam_Section_Total_Info.H_Bar_Add_Top_K
        
        ' Both ends sit inside the section faces by the two cover offsets. Example: Xo = 0,
        ' a_Scaled = 400, covers 25 + 10 give Start_Point = -165 and end_Point = 165.
        Dim Start_Point As Decimal = Xo - a_Scaled / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim end_Point As Decimal = Xo + a_Scaled / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' The bar row sits below the top edge Yo by both covers plus one leader height.
        Dim Y_Bar As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 0.8 * SYS_D_TextH_SM

        Dim i_DT As Decimal
        ' Each leader drops by Circle_Rad and moves left by half of it, so every leader ends at
        ' Y_Bar - Circle_Rad.
        Dim Circle_Rad As Decimal = 0.8 * SYS_D_TextH_SM
        ' The label's line starts seven small text heights left of the section's left face,
        ' outside the section outline.
        Dim Text_stPoint As Decimal = Xo - a_Scaled / 2 - 7 * SYS_D_TextH_SM
        ' A quantity of zero or less, or a section that is not flagged End_Section, draws nothing.
        If H_Bar.C_Quantity < 1 Or End_Section = False Then Exit Sub

        ' Layout ID 0 draws one bar at the section centre and leaves i_DT at zero. No later Case
        ' matches 0, so only this single bar is drawn whatever the quantity.
        If Capacity_ID = 0 Then
            Call molDraw_ORG.Add_SNode(Xo, Y_Bar)
            Call molDraw_ORG.Add_Line(Xo, Y_Bar, Xo - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
        Else

            ' Every non-zero layout always gets the two corner bars, at slot 0 and at the last
            ' slot.
            Call molDraw_ORG.Add_SNode(Start_Point, Y_Bar)
            Call molDraw_ORG.Add_Line(Start_Point, Y_Bar, Start_Point - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
            Call molDraw_ORG.Add_SNode(end_Point, Y_Bar)
            Call molDraw_ORG.Add_Line(end_Point, Y_Bar, end_Point - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

            ' There are A_Capacity slots, so the span is split into A_Capacity - 1 gaps. Example:
            ' span 330 with A_Capacity 4 gives i_DT = 110 and slots at 0, 110, 220 and 330 from
            ' Start_Point.
            i_DT = (end_Point - Start_Point) / (Bar_Cap.A_Capacity - 1)
        End If


        ' Each Case adds only the inner bars; the two corner bars are already placed. A quantity
        ' with no matching If draws just the corners.
        Select Case Capacity_ID
            Case 1
                ' Layout 1 fills slots 1 to C_Quantity - 2, so corners plus this loop make
                ' C_Quantity bars. Example: quantity 5 adds slots 1, 2 and 3.
                For i = 1 To H_Bar.C_Quantity - 2
                    Call molDraw_ORG.Add_SNode(Start_Point + i * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i * i_DT, Y_Bar, Start_Point + i * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                Next

            Case 2, 3
                ' For layouts 2 and 3, four bars fill slots 0, 1, 2 and the last slot; other
                ' quantities keep only the corners.
                If H_Bar.C_Quantity = 4 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
            Case 4, 5
                ' Three bars add only slot 2, between the corners.
                If H_Bar.C_Quantity = 3 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
                ' Four bars skip slot 2 and use slots 1 and 3, giving a symmetric pair inside the
                ' corners.
                If H_Bar.C_Quantity = 4 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
                ' Five bars fill every slot from 1 to 3.
                If H_Bar.C_Quantity = 5 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
            Case 6
                ' Layout 6 with four bars uses slots 2 and 3.
                If H_Bar.C_Quantity = 4 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
                ' Six bars fill slots 1 to 4 between the corners.
                If H_Bar.C_Quantity = 6 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 4 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 4 * i_DT, Y_Bar, Start_Point + 4 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If

            Case 7
                ' Layout 7 with four bars takes every second inner slot, 2 and 4.
                If H_Bar.C_Quantity = 4 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 4 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 4 * i_DT, Y_Bar, Start_Point + 4 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
                ' Seven bars fill slots 1 to 5.
                If H_Bar.C_Quantity = 7 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 4 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 4 * i_DT, Y_Bar, Start_Point + 4 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 5 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 5 * i_DT, Y_Bar, Start_Point + 5 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If

            Case 8
                ' Layout 8 with four bars uses slots 3 and 5.
                If H_Bar.C_Quantity = 4 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 5 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 5 * i_DT, Y_Bar, Start_Point + 5 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
                ' Nine bars fill slots 1 to 7.
                If H_Bar.C_Quantity = 9 Then
                    Call molDraw_ORG.Add_SNode(Start_Point + i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + i_DT, Y_Bar, Start_Point + i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 2 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 2 * i_DT, Y_Bar, Start_Point + 2 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 3 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 3 * i_DT, Y_Bar, Start_Point + 3 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 4 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 4 * i_DT, Y_Bar, Start_Point + 4 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 5 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 5 * i_DT, Y_Bar, Start_Point + 5 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 6 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 6 * i_DT, Y_Bar, Start_Point + 6 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

                    Call molDraw_ORG.Add_SNode(Start_Point + 7 * i_DT, Y_Bar)
                    Call molDraw_ORG.Add_Line(Start_Point + 7 * i_DT, Y_Bar, Start_Point + 7 * i_DT - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")
                End If
        End Select
        ' This horizontal line runs from the text start to the foot of the rightmost leader at
        ' end_Point. Every leader foot lies on it, including the single centred bar of layout 0.
        Call molDraw_ORG.Add_Line(Text_stPoint, Y_Bar - Circle_Rad, end_Point - 0.5 * Circle_Rad, Y_Bar - Circle_Rad, "LA.KHAC")

        ' The label reads quantity, then %%c, the AutoCAD text code for a diameter sign, then
        ' diameter. It sits 0.4 text heights in from the line start and 0.32 above the line.
        Call molDraw_ORG.Add_Text_L_SMText(Text_stPoint + 0.4 * SYS_D_TextH_SM, Y_Bar - Circle_Rad + 0.32 * SYS_D_TextH_SM, H_Bar.C_Quantity & "%%c" & H_Bar.B_Fi)
        ' The bar mark label is placed one small text height left of the line start, at the line's
        ' height.
        Call molDraw_ORG.Add_SoThep(Text_stPoint - SYS_D_TextH_SM, Y_Bar - Circle_Rad, H_Bar.A_Label)
    End Sub

End Module
