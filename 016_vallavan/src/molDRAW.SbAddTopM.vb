' Draws the extra top bars of a beam cross-section as dots at the top bar row, each with a leader
' up to a shared horizontal line. A text with the bar count and diameter and a bar-mark label sit
' left of the section. All sizes and counts come from module-level state: Beam_Section_Total_Info,
' the Bar_Capacity table, the SYS_ cover and text-height settings, and the scale factor. The
' Add_SNode, Add_Line, Add_Text_L_SMText and Add_SoThep helpers do the drawing. Bars go at evenly
' spaced slots across the section. A hard-coded table, keyed by capacity ID and bar count, chooses
' which slots are used.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices.ComTypes
Imports System.Net.Mail
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.Common
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Colors
Imports System.Windows.Forms
Imports System.Reflection.Emit
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports ExcelDataReader
Imports System.Reflection.Metadata
Imports System.Reflection
Imports System.Drawing
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Module molDraw
#Region "----------------molDraw_Draw_Beam_Internal_Support--Dam---------------"

    ''' <summary>
    ''' Xo is the horizontal centre of the section, since the bar row runs from Xo - Section_W/2 to
    ''' Xo + Section_W/2 less cover. Yo is the level the bar row is inset below. End_Section picks
    ''' between the extra-top-bar layout and the typical-top-bar layout used for other sections.
    ''' </summary>
    Public Sub Draw_SB_Add_Top_M_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, _
                                     ByVal End_Section As Boolean)
        ' Section size is scaled to drawing units here, so the cover and text offsets below must
        ' already be in drawing units.
        Dim Section_W As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim Section_H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        ' The capacity ID drives two things: the Select Case layout table and the slot count
        ' A_Capacity used to space the bars.
        Dim Bar_Capacity_ID = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Capacity_Info As Bar_Capacity_Info = Bar_Capacity(Bar_Capacity_ID)

        ' Three bar groups are read. Add_Top gives count, diameter and label in end sections.
        ' T_Main's count decides whether the non-end layout is drawn, and Bar_Top_Typical supplies
        ' that layout's label.
        Dim Add_Top As Bar_Main_Info = Beam_Section_Total_Info.G_Bar_Add_Top_M
        Dim T_Main As Bar_Main_Info = Beam_Section_Total_Info.E_Bar_Main_Top
        Dim Bar_Top_Typical As Bar_Main_Info = Beam_Section_Total_Info.K_Bar_Top_Typical

        Dim Ao1 As Decimal = SYS_Bar_Ao1
        Dim Ao2 As Decimal = SYS_Bar_Ao2

        ' Bar centres sit inside both faces by the two cover parts. For example, with a scaled
        ' width of 300, Ao1 + Ao2 = 40 and Xo = 0, the row runs from -110 to 110.
        Dim Lan_can_A_1 As Decimal = Xo - Section_W / 2 + Ao1 + Ao2
        Dim Lan_can_A_2 As Decimal = Xo + Section_W / 2 - Ao1 - Ao2
        ' Lan_can_Y is the single y at which every bar dot is drawn.
        Dim Lan_can_Y As Decimal = Yo - Ao1 - Ao2

        ' Ao is the leader rise. Each leader climbs Ao and steps left Ao*0.5, so every leader top
        ' lands at Lan_can_Y + Ao whatever slot it starts from.
        Dim Ao As Decimal = Ao1 + Ao2 + 3.2 * SYS_D_TextH_SM
        ' The text anchor is placed 7 small-text heights left of the left face, where the
        ' horizontal line begins.
        Dim Toa_do_Text As Decimal = Xo - Section_W / 2 - 7 * SYS_D_TextH_SM

        ' The early exit comes after the setup, so nothing is drawn when there are no extra top
        ' bars or when this is section number 1.
        If Add_Top.C_Quantity < 1 Or Beam_Section_Total_Info.A_SectionNum = 1 Then Exit Sub
        '--Draw Corner Add.Top.M

        If End_Section Then
            ' Delta is the gap between A_Capacity evenly spaced slots, with slot 0 on Lan_can_A_1
            ' and the last slot on Lan_can_A_2. With the row from -110 to 110 and A_Capacity = 5,
            ' Delta = 220/4 = 55, giving slots at -110, -55, 0, 55 and 110.
            Dim Delta As Decimal = (Lan_can_A_2 - Lan_can_A_1) / (Capacity_Info.A_Capacity - 1)

            ' Each case draws a dot at Lan_can_A_1 + k*Delta for the slots k it lists, plus a
            ' leader from each dot. It then draws one horizontal line from Toa_do_Text to the top
            ' of the rightmost leader; because every leader top shares the same y, that line
            ' passes through all of them. Slot 0 is never picked here. A count with no matching
            ' branch draws no dots, yet the text and label after the Select are still drawn.
            Select Case Bar_Capacity_ID
                ' Capacity 1 draws a bar only when the count is 1, at slot 1.
                Case 1
                    If Add_Top.C_Quantity = 1 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
                ' IDs 2 and 3 share one layout: two bars at slots 1 and 2.
                Case 2, 3
                    If Add_Top.C_Quantity = 2 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 2 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 2 * Delta, Lan_can_Y, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
                ' IDs 4 and 5: two bars use slots 1 and 3, and three bars fill slots 1, 2 and 3.
                Case 4, 5
                    If Add_Top.C_Quantity = 2 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 3 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 3 * Delta, Lan_can_Y, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If

                    If Add_Top.C_Quantity = 3 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 2 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 2 * Delta, Lan_can_Y, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 3 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 3 * Delta, Lan_can_Y, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If

                ' ID 6 lists only the two-bar layout, at slots 1 and 4.
                Case 6
                    If Add_Top.C_Quantity = 2 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 4 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 4 * Delta, Lan_can_Y, Lan_can_A_1 + 4 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 4 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
                ' ID 7: two bars use slots 1 and 5, and three add the middle slot 3.
                Case 7
                    If Add_Top.C_Quantity = 2 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 5 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 5 * Delta, Lan_can_Y, Lan_can_A_1 + 5 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 5 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If

                    If Add_Top.C_Quantity = 3 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 3 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 3 * Delta, Lan_can_Y, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 5 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 5 * Delta, Lan_can_Y, Lan_can_A_1 + 5 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 5 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
                ' ID 8 has the most layouts. Two bars go at slots 1 and 7, and three add slot 4;
                ' the line always ends at the slot 7 leader.
                Case 8
                    If Add_Top.C_Quantity = 2 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 7 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 7 * Delta, Lan_can_Y, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If

                    If Add_Top.C_Quantity = 3 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 4 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 4 * Delta, Lan_can_Y, Lan_can_A_1 + 4 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 7 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 7 * Delta, Lan_can_Y, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
                    ' Four bars go in pairs near each end, at slots 1, 2 and 6, 7.
                    If Add_Top.C_Quantity = 4 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 2 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 2 * Delta, Lan_can_Y, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 6 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 6 * Delta, Lan_can_Y, Lan_can_A_1 + 6 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 7 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 7 * Delta, Lan_can_Y, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If

                    ' Five bars take the four-bar slots plus the middle slot 4.
                    If Add_Top.C_Quantity = 5 Then
                        Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 2 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 2 * Delta, Lan_can_Y, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 4 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 4 * Delta, Lan_can_Y, Lan_can_A_1 + 4 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 6 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 6 * Delta, Lan_can_Y, Lan_can_A_1 + 6 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                        Add_SNode(Lan_can_A_1 + 7 * Delta, Lan_can_Y)
                        Add_Line(Lan_can_A_1 + 7 * Delta, Lan_can_Y, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)


                        Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 7 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)
                    End If
            End Select

            ' %%c is the AutoCAD text control code for the diameter sign, so a count of 3 and B_Fi
            ' of 20 produce "3%%c20". The text sits just above the horizontal line and slightly
            ' right of its start.
            Add_Text_L_SMText(Toa_do_Text + 0.4 * SYS_D_TextH_SM, Lan_can_Y + Ao + 0.32 * SYS_D_TextH_SM,
                              CStr(Add_Top.C_Quantity) & "%%c" + CStr(Add_Top.B_Fi))
            ' The bar-mark label is placed one small-text height left of the horizontal line's
            ' start, at the line's height.
            Add_SoThep(Toa_do_Text - SYS_D_TextH_SM, Lan_can_Y + Ao, Add_Top.A_Label)
        Else
            ' Outside end sections, typical top bars are drawn only when the main top bars leave
            ' free slots, that is when their count is below A_Capacity.
            If T_Main.C_Quantity < Capacity_Info.A_Capacity Then
                ' This uses the same slot spacing as the end-section branch, so the dots line up
                ' with the same grid.
                Dim Delta As Decimal = (Lan_can_A_2 - Lan_can_A_1) / (Capacity_Info.A_Capacity - 1)
                ' Only capacity IDs 3 and 4 have a typical-bar layout, each showing two bars.
                ' Other IDs draw nothing in this branch.
                If Bar_Capacity_ID = 3 Then
                    Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                    Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    Add_SNode(Lan_can_A_1 + 2 * Delta, Lan_can_Y)
                    Add_Line(Lan_can_A_1 + 2 * Delta, Lan_can_Y, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 2 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    ' The count is fixed at 2 to match the two dots drawn. The diameter comes from
                    ' the system typical top bar size, not from Add_Top.
                    Add_Text_L_SMText(Toa_do_Text + 0.4 * SYS_D_TextH_SM, Lan_can_Y + Ao + 0.32 * SYS_D_TextH_SM, "2%%c" & CStr(SYS_Bar_Typical_Top_Fi))
                    Add_SoThep(Toa_do_Text - SYS_D_TextH_SM, Lan_can_Y + Ao, Bar_Top_Typical.A_Label)
                End If
                ' ID 4 uses slots 1 and 3 instead of 1 and 2. The text and label are placed the
                ' same way as for ID 3.
                If Bar_Capacity_ID = 4 Then
                    Add_SNode(Lan_can_A_1 + Delta, Lan_can_Y)
                    Add_Line(Lan_can_A_1 + Delta, Lan_can_Y, Lan_can_A_1 + Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    Add_SNode(Lan_can_A_1 + 3 * Delta, Lan_can_Y)
                    Add_Line(Lan_can_A_1 + 3 * Delta, Lan_can_Y, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    Add_Line(Toa_do_Text, Lan_can_Y + Ao, Lan_can_A_1 + 3 * Delta - Ao * 0.5, Lan_can_Y + Ao, LA_KHAC)

                    Add_Text_L_SMText(Toa_do_Text + 0.4 * SYS_D_TextH_SM, Lan_can_Y + Ao + 0.32 * SYS_D_TextH_SM, "2%%c" & CStr(SYS_Bar_Typical_Top_Fi))
                    Add_SoThep(Toa_do_Text - SYS_D_TextH_SM, Lan_can_Y + Ao, Bar_Top_Typical.A_Label)
                End If
            End If

        End If

    End Sub

#End Region
End Module
