' Draws the bottom main reinforcement of a beam cross-section. It places a node for each bottom
' bar inside the cover and hangs a diagonal leader from each node. It then joins the leaders with
' one horizontal line and writes the bar count, diameter and bar mark beside that line. All
' geometry comes from the shared Beam_Section_Total_Info and the scale, cover and text-height
' settings. The section's bar-capacity type and bar quantity decide which slots get a bar.
Partial Module molDraw

#Region "Part - Beam - Section"

    ''' <summary>
    ''' Xo is the section's horizontal centre and Yo its top face, because the bar row is placed at
    ''' Yo minus the scaled height plus cover. Type 0 draws one bar at the centre. Other types draw
    ''' the two corner bars first, then the intermediate bars. All output goes through the drawing
    ''' helpers, and nothing is returned.
    ''' </summary>
    Public Sub Draw_SB_Main_Bottom_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal)

        'Thong so thep
        Dim B1 As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H1 As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim type As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        ' Capacity entry indexed by type; its A_Capacity sets how many equal slots the bottom row
        ' is divided into.
        Dim A_Capacity_Info As Bar_Capacity_Info = Bar_Capacity(type)
        Dim Bar_Info As Bar_Main_Info = Beam_Section_Total_Info.F_Bar_Main_Bottom

        '************************

        'Xac dinh diem dung SNode cho tung truong hop ben cot, ben phai

        '**********************

        'Xac dinh diem Node ben cot
        Dim x_left As Decimal = Xo - B1 / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        ' Corner bars sit inside both cover offsets on each side face. For example, a scaled width
        ' of 200 and covers summing to 30 give x_left = Xo - 70 and x_right = Xo + 70.
        Dim x_right As Decimal = Xo + B1 / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim y_1 As Decimal
        ' The bottom face is at Yo - H1, and the bar row is raised above it by the same two cover
        ' offsets.
        y_1 = Yo - H1 + SYS_Bar_Ao1 + SYS_Bar_Ao2

        Dim Step_x As Decimal = 0
        ' Vertical drop of every leader; each leader also runs left by half this amount, so every
        ' leader end lies on the line y_1 - Yo_Text that the final horizontal line follows.
        Dim Yo_Text As Decimal = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM
        ' The horizontal label line starts seven text heights left of the section's left face,
        ' which leaves room for the count text and the bar mark.
        Dim x_text As Decimal = Xo - B1 / 2 - 7 * SYS_D_TextH_SM

        'Tinh toan thong so Step_x
        If type = 0 Then
            'Thong so cho dam 1 thanh thep

            'Bo tri Node ban dau
            Add_SNode(Xo, y_1)

            'Duong gia tri qui uoc thep
            Add_Line(Xo, y_1, Xo - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

        Else
            'Thong so cho dam nhieu thanh thep
            Add_SNode(x_left, y_1)

            'Duong gia tri qui uoc thep
            Add_Line(x_left, y_1, x_left - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

            'Bo tri Node ban dau
            Add_SNode(x_right, y_1)

            'Duong gia tri qui uoc thep
            Add_Line(x_right, y_1, x_right - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

            ' Slot spacing comes from the capacity, not from the actual quantity, so a smaller
            ' quantity fills chosen slots instead of spreading evenly. With a span of 140 and
            ' A_Capacity 4, Step_x = 140 / 3, about 46.67. A_Capacity must be above 1 here,
            ' because Decimal division by zero throws.
            Step_x = (x_right - x_left) / (A_Capacity_Info.A_Capacity - 1)

        End If

        ' Adds the intermediate bars between the two corners. Type 0, types with no case, and
        ' quantities not listed for a type get no intermediate bars.
        Select Case type
            Case 1

                ' A quantity n adds n - 2 intermediate bars at slots 1 to n - 2, counted from the
                ' left corner. With a quantity of 2 or less the loop does not run.
                For i As Integer = 1 To Bar_Info.C_Quantity - 2
                    Add_SNode(x_left + i * Step_x, y_1)
                    Add_Line(x_left + i * Step_x, y_1, x_left + i * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                Next

            Case 2, 3

                ' Four bars add slots 1 and 2 to the corner bars at slot 0 and the right end.
                If Bar_Info.C_Quantity = 4 Then

                    Add_SNode(x_left + Step_x, y_1)
                    Add_Line(x_left + Step_x, y_1, x_left + Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

            Case 4, 5

                ' Five bars fill slots 1 to 3 between the corners.
                If Bar_Info.C_Quantity = 5 Then

                    Add_SNode(x_left + 1 * Step_x, y_1)
                    Add_Line(x_left + 1 * Step_x, y_1, x_left + 1 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If
            Case 6

                ' Four bars use slots 2 and 3; six bars fill slots 1 to 4.
                If Bar_Info.C_Quantity = 4 Then
                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

                If Bar_Info.C_Quantity = 6 Then

                    Add_SNode(x_left + 1 * Step_x, y_1)
                    Add_Line(x_left + 1 * Step_x, y_1, x_left + 1 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 4 * Step_x, y_1)
                    Add_Line(x_left + 4 * Step_x, y_1, x_left + 4 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

            Case 7

                ' Four bars use slots 2 and 4; seven bars fill slots 1 to 5.
                If Bar_Info.C_Quantity = 4 Then
                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 4 * Step_x, y_1)
                    Add_Line(x_left + 4 * Step_x, y_1, x_left + 4 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

                If Bar_Info.C_Quantity = 7 Then

                    Add_SNode(x_left + 1 * Step_x, y_1)
                    Add_Line(x_left + 1 * Step_x, y_1, x_left + 1 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 4 * Step_x, y_1)
                    Add_Line(x_left + 4 * Step_x, y_1, x_left + 4 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 5 * Step_x, y_1)
                    Add_Line(x_left + 5 * Step_x, y_1, x_left + 5 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

            Case 8

                ' Four bars use slots 3 and 5; nine bars fill slots 1 to 7. Once the slots are
                ' drawn, the horizontal line runs from x_text to the last leader end, and the
                ' label text joins the quantity and diameter with the AutoCAD diameter code %%c.
                If Bar_Info.C_Quantity = 4 Then
                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 5 * Step_x, y_1)
                    Add_Line(x_left + 5 * Step_x, y_1, x_left + 5 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If

                If Bar_Info.C_Quantity = 9 Then

                    Add_SNode(x_left + 1 * Step_x, y_1)
                    Add_Line(x_left + 1 * Step_x, y_1, x_left + 1 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 2 * Step_x, y_1)
                    Add_Line(x_left + 2 * Step_x, y_1, x_left + 2 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 3 * Step_x, y_1)
                    Add_Line(x_left + 3 * Step_x, y_1, x_left + 3 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 4 * Step_x, y_1)
                    Add_Line(x_left + 4 * Step_x, y_1, x_left + 4 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 5 * Step_x, y_1)
                    Add_Line(x_left + 5 * Step_x, y_1, x_left + 5 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 6 * Step_x, y_1)
                    Add_Line(x_left + 6 * Step_x, y_1, x_left + 6 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

                    Add_SNode(x_left + 7 * Step_x, y_1)
                    Add_Line(x_left + 7 * Step_x, y_1, x_left + 7 * Step_x - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")
                End If
        End Select

        'Them duong ngang ket noi cac thanh thep voi nhau
        Add_Line(x_text, y_1 - Yo_Text, If(type = 0, Xo, x_right) - 0.5 * Yo_Text, y_1 - Yo_Text, "LA.KHAC")

        'Ghi thong tin thep chu
        Add_Text_L_SMText(x_text + 0.4 * SYS_D_TextH_SM, y_1 - Yo_Text + 0.32 * SYS_D_TextH_SM, CStr(Bar_Info.C_Quantity) & "%%c" & Bar_Info.B_Fi)

        'Them so hieu thep
        Add_SoThep(x_text - SYS_D_TextH_SM, y_1 - Yo_Text, Bar_Info.A_Label)

    End Sub

#End Region

End Module
