' Draws the additional top reinforcement of a beam cross-section. Each bar gets a node and a short
' leader rising up and to the left, and a horizontal line joins the leaders out past the section's
' left face, where a quantity/diameter text and a bar label are written. Bar positions come from
' the scaled beam width, the two cover offsets SYS_Bar_Ao1 and SYS_Bar_Ao2, and the capacity
' record picked by the section's capacity ID, which divides the top row into equally spaced slots.
' End sections draw the section's own additional bars at fixed slot indices chosen by capacity ID
' and quantity. Other sections draw two typical top bars, only for capacity IDs 3 and 4 and only
' while the main top bars leave the row unfilled. All lines go to layer "LA.KHAC" through
' molDraw_ORG.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Partial Module molDraw


    ''' <summary>
    ''' Xo is the horizontal centre of the section and Yo its top face, both in drawing units.
    ''' End_Section picks which branch below runs.
    ''' </summary>
    Public Sub Draw_SB_Add_Top_M_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        ' Section width is converted to drawing units by the global scale factor so that it
        ' matches the cover offsets and text heights used below.
        Dim B_beam As Decimal = molSYS_VAR.Beam_Section_Total_Info.C_Section.A_B * molSYS_VAR.SYS_Draw_Scale_factor
        Dim H_beam As Decimal = molSYS_VAR.Beam_Section_Total_Info.C_Section.B_H * molSYS_VAR.SYS_Draw_Scale_factor

        Dim Cap_ID As Integer = molSYS_VAR.Beam_Section_Total_Info.Q_BarCapacity_ID
        ' The capacity record for this section's capacity ID supplies A_Capacity, the number of
        ' bar slots across the top row.
        Dim Capacity As molSYS_TYPE.Bar_Capacity_Info = Bar_Capacity(Cap_ID)

        Dim Addtop As molSYS_TYPE.Bar_Main_Info = molSYS_VAR.Beam_Section_Total_Info.G_Bar_Add_Top_M
        Dim TopBar As molSYS_TYPE.Bar_Main_Info = molSYS_VAR.Beam_Section_Total_Info.E_Bar_Main_Top
        Dim TypTopBar As molSYS_TYPE.Bar_Main_Info = molSYS_VAR.Beam_Section_Total_Info.K_Bar_Top_Typical

        ' x1 and x2 bound the bar centres after removing both cover offsets on each side, and yx
        ' is the bar row height below the top face. Example: Xo=0, B_beam=300, Ao1+Ao2=40 gives
        ' x1=-110 and x2=110.
        Dim x1 As Decimal = (Xo - B_beam / 2) + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim x2 As Decimal = (Xo + B_beam / 2) - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim yx As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' dyinfo is the vertical rise of every leader. Each leader also shifts left by half this
        ' rise, so the tops of all leaders sit on one horizontal line at yx+dyinfo.
        Dim dyinfo As Decimal = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM

        ' XL is the left end of the horizontal leader line, seven small text heights left of the
        ' section's left face.
        Dim XL As Decimal = Xo - B_beam / 2 - 7 * SYS_D_TextH_SM

        ' Nothing is drawn when there are no additional bars or when this is section number 1.
        If Addtop.C_Quantity < 1 Or molSYS_VAR.Beam_Section_Total_Info.A_SectionNum = 1 Then GoTo THOAT1

        If End_Section Then
            ' Slot k lies at x1 + k*dx, with slot 0 at x1 and slot A_Capacity-1 at x2. Example: a
            ' span of 220 with A_Capacity 8 gives dx of about 31.43. A_Capacity must be at least
            ' 2, because with 1 the Decimal division raises DivideByZeroException.
            Dim dx As Decimal = (x2 - x1) / (Capacity.A_Capacity - 1)
            ' Each case handles only the quantities it lists. Any other quantity draws no bars,
            ' but the text and label after this Select are still written.
            Select Case Cap_ID
                Case 1
                    If Addtop.C_Quantity = 1 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        ' The leader runs from the bar node up and to the left. The following
                        ' horizontal line reaches from XL to the top of the rightmost leader,
                        ' which joins every leader in the group.
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    End If

                ' For capacity IDs 2 and 3, two bars use slots 1 and 2.
                Case 2, 3
                    If Addtop.C_Quantity = 2 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 2 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 2 * dx, yx, x1 + 2 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 2 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    End If

                ' Two bars use slots 1 and 3. Three bars fill slots 1, 2 and 3.
                Case 4, 5
                    If Addtop.C_Quantity = 2 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 3 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 3 * dx, yx, x1 + 3 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 3 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    ElseIf Addtop.C_Quantity = 3 Then

                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 2 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 2 * dx, yx, x1 + 2 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 3 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 3 * dx, yx, x1 + 3 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 3 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                    End If

                ' Two bars use slots 1 and 4.
                Case 6
                    If Addtop.C_Quantity = 2 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 4 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 4 * dx, yx, x1 + 4 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 4 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    End If

                ' Two bars use slots 1 and 5. Three bars add slot 3 between them.
                Case 7
                    If Addtop.C_Quantity = 2 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 5 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 5 * dx, yx, x1 + 5 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 5 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    ElseIf Addtop.C_Quantity = 3 Then

                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 3 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 3 * dx, yx, x1 + 3 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 5 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 5 * dx, yx, x1 + 5 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 5 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                    End If

                ' Bars spread over slots 1 to 7: two use 1 and 7; three use 1, 4 and 7; four use
                ' 1, 2, 6 and 7; five use 1, 2, 4, 6 and 7.
                Case 8
                    If Addtop.C_Quantity = 2 Then
                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 7 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 7 * dx, yx, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    ElseIf Addtop.C_Quantity = 3 Then

                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 4 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 4 * dx, yx, x1 + 4 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 7 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 7 * dx, yx, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    ElseIf Addtop.C_Quantity = 4 Then

                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 2 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 2 * dx, yx, x1 + 2 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 6 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 6 * dx, yx, x1 + 6 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 7 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 7 * dx, yx, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                    ElseIf Addtop.C_Quantity = 5 Then

                        molDraw_ORG.Add_SNode(x1 + dx, yx)
                        molDraw_ORG.Add_Line(x1 + dx, yx, x1 + dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 2 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 2 * dx, yx, x1 + 2 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 4 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 4 * dx, yx, x1 + 4 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 6 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 6 * dx, yx, x1 + 6 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_SNode(x1 + 7 * dx, yx)
                        molDraw_ORG.Add_Line(x1 + 7 * dx, yx, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                        molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 7 * dx - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                    End If
            End Select
            ' The text sits just right of XL and slightly above the horizontal line. %%c is the
            ' AutoCAD code for the diameter symbol, so quantity 3 with B_Fi 20 reads 3Ø20.
            molDraw_ORG.Add_Text_L_SMText(XL + 0.4 * SYS_D_TextH_SM, yx + dyinfo + 0.32 * SYS_D_TextH_SM, _
                               Addtop.C_Quantity & "%%c" & Addtop.B_Fi)
            ' The bar label goes one text height left of XL, level with the horizontal line.
            molDraw_ORG.Add_SoThep(XL - SYS_D_TextH_SM, yx + dyinfo, Addtop.A_Label)
        Else
            ' Non-end sections skip drawing once the main top bars already fill every slot.
            If TopBar.C_Quantity >= Capacity.A_Capacity Then GoTo THOAT1
            ' Uses the same slot spacing as the end-section branch, so slot indices here mean the
            ' same positions.
            Dim x_spac As Decimal = (x2 - x1) / (Capacity.A_Capacity - 1)
            ' Capacity ID 3 places the two typical bars in slots 1 and 2. The count text is fixed
            ' at "2", and the diameter comes from SYS_Bar_Typical_Top_Fi rather than from a bar
            ' record.
            If Cap_ID = 3 Then
                molDraw_ORG.Add_SNode(x1 + x_spac, yx)
                molDraw_ORG.Add_Line(x1 + x_spac, yx, x1 + x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                molDraw_ORG.Add_SNode(x1 + 2 * x_spac, yx)
                molDraw_ORG.Add_Line(x1 + 2 * x_spac, yx, x1 + 2 * x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 2 * x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                molDraw_ORG.Add_Text_L_SMText(XL + 0.4 * SYS_D_TextH_SM, yx + dyinfo + 0.32 * SYS_D_TextH_SM, _
                        "2" & "%%c" & SYS_Bar_Typical_Top_Fi)
                molDraw_ORG.Add_SoThep(XL - SYS_D_TextH_SM, yx + dyinfo, TypTopBar.A_Label)
            End If
            ' Capacity ID 4 places the two typical bars in slots 1 and 3. Every other capacity ID
            ' draws nothing in non-end sections.
            If Cap_ID = 4 Then
                molDraw_ORG.Add_SNode(x1 + x_spac, yx)
                molDraw_ORG.Add_Line(x1 + x_spac, yx, x1 + x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                molDraw_ORG.Add_SNode(x1 + 3 * x_spac, yx)
                molDraw_ORG.Add_Line(x1 + 3 * x_spac, yx, x1 + 3 * x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")

                molDraw_ORG.Add_Line(XL, yx + dyinfo, x1 + 3 * x_spac - 0.5 * dyinfo, yx + dyinfo, "LA.KHAC")
                molDraw_ORG.Add_Text_L_SMText(XL + 0.4 * SYS_D_TextH_SM, yx + dyinfo + 0.32 * SYS_D_TextH_SM, _
                        "2" & "%%c" & SYS_Bar_Typical_Top_Fi)
                molDraw_ORG.Add_SoThep(XL - SYS_D_TextH_SM, yx + dyinfo, TypTopBar.A_Label)
            End If

        End If


' Single exit point shared by the early GoTo jumps, so skipped cases leave the drawing untouched.
THOAT1:
    End Sub

End Module
