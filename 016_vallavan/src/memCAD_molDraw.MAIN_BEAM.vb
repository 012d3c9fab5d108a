' Draws the top main bars of a beam cross-section, in the routine's bottom view, from the shared
' Beam_Section_Total_Info record and the Bar_Capacity layout table. The routine places one node
' and one slanted leader per bar along a row set in by the cover distances, and picks the bar
' positions by layout ID and bar count. It then draws one horizontal label line through the leader
' tops, the quantity and diameter text, and the bar mark. The leaders go in first, because the
' label line is placed at their common top height and ends at the rightmost one.
Partial Module molDraw
'\=========================================================================================================================================
'\DRAW_SB
'\=========================================================================================================================================

    '\------------------------------------------------------------------------------------------------------------------------------------------------
    '\        BOTTOM VIEW
    '\------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Draw_SB_Main_Top_Bar(Xo As Decimal, Yo As Decimal)
        ' Section width after scaling by SYS_Draw_Scale_factor, so all offsets below are in
        ' drawing units.
        Dim B As Decimal
        Dim H As Decimal
        Dim A_Bar As Bar_Main_Info
        Dim Q_BarCapacity_ID As Integer
        Dim A_BarCapacity As Bar_Capacity_Info

        Dim Xmin As Decimal
        Dim Xmax As Decimal
        Dim Ymin As Decimal
        Dim Yadd As Decimal
        ' Gap between adjacent bar slots. It is set only for layouts other than 0 and stays 0 for
        ' layout 0, which never reads it.
        Dim Xspace As Decimal

        ' Left end of the label line, seven small text heights outside the section's left face.
        Dim Bar_label_X As Decimal


        B = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        H = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        A_Bar = Beam_Section_Total_Info.E_Bar_Main_Top
        Q_BarCapacity_ID = Beam_Section_Total_Info.Q_BarCapacity_ID
        ' The capacity record is read for every ID, including 0, whose drawing does not use it.
        A_BarCapacity = Bar_Capacity(Q_BarCapacity_ID)

        ' Corner bars are set in from each side face by both cover values; for example, Xo = 0, B
        ' = 300 and covers summing to 40 give Xmin = -110 and Xmax = 110. The row itself sits the
        ' same cover distance below Yo.
        Xmin = Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Xmax = Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Ymin = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2

        ' Each leader rises Yadd and runs left by half of that. Its top lands at Ymin + Yadd = Yo
        ' + 1.2 small text heights, just clear of the level Yo for the label text.
        Yadd = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM
        ' Layout 0 draws a single bar at the centre and ignores C_Quantity.
        If Q_BarCapacity_ID = 0 Then
            Call Add_SNode(Xo, Ymin)
            Call Add_Line(Xo, Ymin, Xo - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
        Else
            ' The two corner bars are drawn for every nonzero layout ID, whatever the quantity.
            Call Add_SNode(Xmin, Ymin)
            Call Add_SNode(Xmax, Ymin)

            Call Add_Line(Xmin, Ymin, Xmin - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
            Call Add_Line(Xmax, Ymin, Xmax - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)

            ' Slot k lies at Xmin + k * Xspace, so slot 0 and the last slot are the corners.
            ' A_Capacity must exceed 1 here. For example, a width of 220 with capacity 5 gives
            ' Xspace = 55 and slots at 0, 55, 110, 165 and 220.
            Xspace = (Xmax - Xmin) / (A_BarCapacity.A_Capacity - 1)
        End If

        ' Each case adds the interior bars for the bar counts it recognises. A count not listed
        ' for its ID, or an ID not listed here, leaves only the two corner bars.
        Select Case Q_BarCapacity_ID
            Case 1
                ' The interior bars take consecutive slots right of the left corner; for example,
                ' C_Quantity = 4 adds slots 1 and 2. A count of 2 or less adds nothing.
                For I As Integer = 1 To A_Bar.C_Quantity - 2
                    Call Add_SNode(Xmin + I * Xspace, Ymin)
                    Call Add_Line(Xmin + I * Xspace, Ymin, Xmin + I * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                Next
            Case 2, 3
                ' Four bars become slots 0, 1, 2 and the last slot. These are evenly spaced only
                ' when the capacity is 4.
                If A_Bar.C_Quantity = 4 Then
                    Call Add_SNode(Xmin + Xspace, Ymin)
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + Xspace, Ymin, Xmin + Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
            Case 4, 5
                ' Three bars add slot 2 between the corners.
                If A_Bar.C_Quantity = 3 Then
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
                ' Four bars add slots 1 and 3, one either side of slot 2.
                If A_Bar.C_Quantity = 4 Then
                    Call Add_SNode(Xmin + 1 * Xspace, Ymin)
                    Call Add_Line(Xmin + 1 * Xspace, Ymin, Xmin + 1 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
                If A_Bar.C_Quantity = 5 Then
                    Call Add_SNode(Xmin + 1 * Xspace, Ymin)
                    Call Add_Line(Xmin + 1 * Xspace, Ymin, Xmin + 1 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
            Case 6
                ' Four bars add slots 2 and 3, the middle pair between the corners.
                If A_Bar.C_Quantity = 4 Then
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
                ' Six bars fill slots 1 to 4.
                If A_Bar.C_Quantity = 6 Then
                    Call Add_SNode(Xmin + 1 * Xspace, Ymin)
                    Call Add_Line(Xmin + 1 * Xspace, Ymin, Xmin + 1 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 4 * Xspace, Ymin)
                    Call Add_Line(Xmin + 4 * Xspace, Ymin, Xmin + 4 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
            Case 7
                ' Four bars add slots 2 and 4.
                If A_Bar.C_Quantity = 4 Then
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 4 * Xspace, Ymin)
                    Call Add_Line(Xmin + 4 * Xspace, Ymin, Xmin + 4 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
                ' Seven bars fill slots 1 to 5.
                If A_Bar.C_Quantity = 7 Then
                    Call Add_SNode(Xmin + 1 * Xspace, Ymin)
                    Call Add_Line(Xmin + 1 * Xspace, Ymin, Xmin + 1 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 4 * Xspace, Ymin)
                    Call Add_Line(Xmin + 4 * Xspace, Ymin, Xmin + 4 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 5 * Xspace, Ymin)
                    Call Add_Line(Xmin + 5 * Xspace, Ymin, Xmin + 5 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
            Case 8
                ' Four bars add slots 3 and 5.
                If A_Bar.C_Quantity = 4 Then
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 5 * Xspace, Ymin)
                    Call Add_Line(Xmin + 5 * Xspace, Ymin, Xmin + 5 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
                ' Nine bars fill slots 1 to 7.
                If A_Bar.C_Quantity = 9 Then
                    Call Add_SNode(Xmin + 1 * Xspace, Ymin)
                    Call Add_Line(Xmin + 1 * Xspace, Ymin, Xmin + 1 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 2 * Xspace, Ymin)
                    Call Add_Line(Xmin + 2 * Xspace, Ymin, Xmin + 2 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 3 * Xspace, Ymin)
                    Call Add_Line(Xmin + 3 * Xspace, Ymin, Xmin + 3 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 4 * Xspace, Ymin)
                    Call Add_Line(Xmin + 4 * Xspace, Ymin, Xmin + 4 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 5 * Xspace, Ymin)
                    Call Add_Line(Xmin + 5 * Xspace, Ymin, Xmin + 5 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 6 * Xspace, Ymin)
                    Call Add_Line(Xmin + 6 * Xspace, Ymin, Xmin + 6 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                    Call Add_SNode(Xmin + 7 * Xspace, Ymin)
                    Call Add_Line(Xmin + 7 * Xspace, Ymin, Xmin + 7 * Xspace - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
                End If
        End Select

        '--Draw Label for Top Bar
        Bar_label_X = Xo - B / 2 - 7 * SYS_D_TextH_SM
        ' The line runs from 7 text heights left of the section's left face to the top of the
        ' rightmost leader drawn, from Xo in layout 0 and from Xmax otherwise.
        Call Add_Line(Bar_label_X, Ymin + Yadd, If(Q_BarCapacity_ID = 0, Xo, Xmax) - 0.5 * Yadd, Ymin + Yadd, LA_KHAC)
        ' The text sits 0.4 text heights in from the line's left end and 0.32 above the line.
        ' Quantity 4 with B_Fi 20 gives the string 4%%c20.
        Call Add_Text_L_SMText(Bar_label_X + 0.4 * SYS_D_TextH_SM, Ymin + Yadd + 0.32 * SYS_D_TextH_SM, A_Bar.C_Quantity & "%%c" & A_Bar.B_Fi)
        ' The bar mark goes one small text height left of the label line's start, at the line's
        ' height.
        Call Add_SoThep(Bar_label_X - SYS_D_TextH_SM, Ymin + Yadd, A_Bar.A_Label)
    End Sub
End Module
