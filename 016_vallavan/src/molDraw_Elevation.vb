' Draws the beam's elevation section labels and its cross-section details in AutoCAD, using
' molDraw_ORG helpers and reading spans, sections, text heights and the drawing scale from
' molSYS_VAR. Draw_Section_Label walks spans 1 to Span_Num and passes each label position to
' Draw_Section_Label_Ex, which marks the top and bottom edges of the elevation. Draw_Section
' places each section in turn below Min_Y. Draw_Section_Ex then draws one section in a fixed
' order: the border first, then stirrups, bar groups, typical side bars, annotations and the name.
' Draw_Section_Border also stores the unscaled width in the registry as it draws the outline.
Imports System.Collections
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports sxcad.molFunc

Partial Module molDraw


    ''' <summary>
    ''' Label x positions are Xo plus node offsets. A span with A_Lenght of 1500 or more gets start,
    ''' middle and end labels. A shorter span gets only one label, at the middle of its clear span.
    ''' </summary>
    Public Sub Draw_Section_Label(Xo As Double, Yo As Double)
        Dim i As Integer

        For i = 1 To molSYS_VAR.Span_Num
            If molSYS_VAR.Span_List(i).A_Lenght >= 1500 Then
                Dim X_a As Decimal
                Dim X_b As Decimal
                Dim X_c As Decimal
                Dim SNode, MNode, ENode As Integer

                ' Each label is offset so its text sits clear of the supports. For example, with
                ' SYS_D_TextH_SM = 2.5, the start label is 6.4 right of XR_Node(i-1), the middle
                ' label is 12.5 left of the clear-span midpoint, and the end label is 4.5 left of
                ' XL_Node(i).
                X_a = Xo + XR_Node(i - 1) + 2.56 * molSYS_VAR.SYS_D_TextH_SM
                SNode = molSYS_VAR.Section_Label_List(i).A_SNode
                X_b = Xo + XR_Node(i - 1) + X_ClearSpan(i) / 2
                X_b = X_b - 5 * molSYS_VAR.SYS_D_TextH_SM
                MNode = molSYS_VAR.Section_Label_List(i).B_MNode
                X_c = Xo + XL_Node(i)
                X_c = X_c - 1.8 * molSYS_VAR.SYS_D_TextH_SM
                ENode = molSYS_VAR.Section_Label_List(i).C_ENode

                ' When all three section numbers match, one label at the start position stands for
                ' the whole span instead of repeating the same number three times.
                If SNode = MNode And MNode = ENode Then
                    Draw_Section_Label_Ex(X_a, SNode)
                Else
                    Draw_Section_Label_Ex(X_a, SNode)
                    Draw_Section_Label_Ex(X_b, MNode)
                    Draw_Section_Label_Ex(X_c, ENode)
                End If
            Else
                Dim X_b As Decimal
                Dim MNode As Integer
                X_b = Xo + XR_Node(i - 1) + X_ClearSpan(i) / 2

                MNode = molSYS_VAR.Section_Label_List(i).B_MNode
                Draw_Section_Label_Ex(X_b, MNode)
            End If

        Next i
    End Sub
    ''' <summary>
    ''' Writes the number just below Max_Y and again just below Min_Y, each with a vertical tick a
    ''' third of a text height to its right. For example, with SYS_D_TextH_MID = 3, the tick is at
    ''' X+1 and runs from Max_Y-2.25 to Max_Y+2.25, and the text is centred at Max_Y-1.5.
    ''' </summary>
    Public Sub Draw_Section_Label_Ex(X As Decimal, Sec_ID As Integer)
        molDraw_ORG.Add_Text_R_MIDText_2(X, molSYS_VAR.Max_Y - 0.5 * molSYS_VAR.SYS_D_TextH_MID, CStr(Sec_ID), LA_TEXT_MC)
        molDraw_ORG.Add_Line(X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Max_Y - 0.75 * molSYS_VAR.SYS_D_TextH_MID, X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Max_Y + 0.75 * molSYS_VAR.SYS_D_TextH_MID, LA_MC)
        molDraw_ORG.Add_Text_R_MIDText_2(X, molSYS_VAR.Min_Y - 0.5 * molSYS_VAR.SYS_D_TextH_MID, CStr(Sec_ID), LA_TEXT_MC)
        molDraw_ORG.Add_Line(X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Min_Y - 0.75 * molSYS_VAR.SYS_D_TextH_MID, X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Min_Y + 0.75 * molSYS_VAR.SYS_D_TextH_MID, LA_MC)
    End Sub

    ''' <summary>
    ''' Section i is centred at Xo+(i-1)*2000*scale, so with a scale of 0.5 sections sit 1000 apart.
    ''' Every section gets the same top line, 19.2 small text heights plus 700 below Min_Y.
    ''' </summary>
    Public Sub Draw_Section(Xo As Decimal, Yo As Decimal)
        Dim i As Integer
        For i = 1 To molSYS_VAR.Section_Num

            Draw_Section_Ex(Xo + (i - 1) * 2000 * molSYS_VAR.SYS_Draw_Scale_factor, molSYS_VAR.Min_Y - 19.2 * molSYS_VAR.SYS_D_TextH_SM - 700, i)
        Next
    End Sub
    ''' <summary>
    ''' Xo is the section's centre line and Yo its top face for every call here. The border is drawn
    ''' first, and the bar and annotation routines use the same reference point.
    ''' </summary>
    Public Sub Draw_Section_Ex(Xo As Decimal, Yo As Decimal, SectionID As Integer)
        With molSYS_VAR.Section_List(SectionID)
            Draw_Section_Border(Xo, Yo, .A_Section, .B_Slab, molSYS_VAR.General_Info.E_Axis_Label)


            Draw_Section_Stirrup(Xo, Yo, .A_Section, .D_Stirrup, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_I_Top(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_M_Top(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_K_Top(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_K3_Top(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_T_Top(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_I_Bottom(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_M_Bottom(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_K_Bottom(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_K3_Bottom(Xo, Yo, .A_Section, .C_Bar, .G_BarCapacity_ID)
            Draw_Section_Bar_Typical_Mid(Xo, Yo, SectionID)
            Draw_Section_CONKE(Xo, Yo, molSYS_VAR.Section_List(SectionID), .G_BarCapacity_ID)
            Draw_Section_Name(Xo, Yo, .A_Section, SectionID)
        End With
    End Sub
    ''' <summary>
    ''' Section and slab sizes are multiplied by SYS_Draw_Scale_factor into drawing units; X0/X1 are
    ''' the side faces and Y0/Y2 the top and bottom faces.
    ''' </summary>
    Public Sub Draw_Section_Border(Xo As Decimal, Yo As Decimal, tSection As Section_Info, tSlab As Slab_Serial_Info, tAxis_Label As Axis_Label_Info)
        Dim B As Decimal
        Dim H As Decimal
        Dim Dx As Decimal
        Dim D_Rec_1 As Decimal
        Dim D_Rec_2 As Decimal
        Dim D_Rec_Height As Decimal

        B = tSection.A_B * molSYS_VAR.SYS_Draw_Scale_factor
        ' The unscaled width, read back with the spans' LxH by the schedule's DAM_DAM line (molThongKe).
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "Bdam", tSection.A_B)
        H = tSection.B_H * molSYS_VAR.SYS_Draw_Scale_factor
        Dx = tSection.C_Dx * molSYS_VAR.SYS_Draw_Scale_factor
        D_Rec_1 = 700 * molSYS_VAR.SYS_Draw_Scale_factor
        D_Rec_2 = 2000 * molSYS_VAR.SYS_Draw_Scale_factor
        ' The frame is at least 2800 scaled tall and grows with beam depth. For example, H = 1200
        ' unscaled gives 1800+1200 = 3000, which beats 2800.
        D_Rec_Height = Math.Max(2800 * molSYS_VAR.SYS_Draw_Scale_factor, 1800 * molSYS_VAR.SYS_Draw_Scale_factor + H)

        Dim X0 As Decimal
        Dim X1 As Decimal
        Dim X0_Text As Decimal
        Dim X1_Text As Decimal
        Dim X_BC As Decimal
        Dim Y0 As Decimal
        Dim YBL1, YBL2, YBR1, YBR2 As Decimal ' BLeft, BRight
        Dim Y2 As Decimal
        Dim Y1_Leg As Decimal
        Dim Y2_Leg As Decimal

        X0 = Xo - B / 2
        X1 = Xo + B / 2

        ' The slab stubs reach 0.8 small text heights (1/1.25) beyond each face, and the break
        ' line is drawn at that point.
        X0_Text = X0 - molSYS_VAR.SYS_D_TextH_SM / 1.25
        X1_Text = X1 + molSYS_VAR.SYS_D_TextH_SM / 1.25

        X_BC = X0 + Dx

        Y0 = Yo
        Y2 = Yo - H

        ' Each slab stub starts Cf below the top face and is Hf thick. For example, Cf = 0 and Hf
        ' = 120 at scale 1 give YBL1 = Y0 and YBL2 = Y0-120.
        YBL1 = Y0 - tSlab.A_Left.C_Cf * molSYS_VAR.SYS_Draw_Scale_factor
        YBL2 = YBL1 - tSlab.A_Left.B_Hf * molSYS_VAR.SYS_Draw_Scale_factor
        YBR1 = Y0 - tSlab.B_Right.C_Cf * molSYS_VAR.SYS_Draw_Scale_factor
        YBR2 = YBR1 - tSlab.B_Right.B_Hf * molSYS_VAR.SYS_Draw_Scale_factor


        Y1_Leg = Y0 + 2.7 * molSYS_VAR.SYS_D_TextH_SM
        Y2_Leg = Y2 - 4.2 * molSYS_VAR.SYS_D_TextH_SM


        molDraw_ORG.Add_Line(X0, Y0, X1, Y0, LA_BT)
        molDraw_ORG.Add_Line(X0, Y2, X1, Y2, LA_BT)

        ' With a slab on this side, the face is drawn only above YBL1 and below YBL2, so the slab
        ' thickness stays open and is closed by the stub lines and the break symbol. Without a
        ' slab, the whole face is one line.
        If tSlab.A_Left.A_Enable Then
            molDraw_ORG.Add_Line(X0, Y0, X0, YBL1, LA_BT)
            molDraw_ORG.Add_Line(X0, YBL1, X0_Text, YBL1, LA_BT)
            molDraw_ORG.Add_Line(X0, Y2, X0, YBL2, LA_BT)
            molDraw_ORG.Add_Line(X0, YBL2, X0_Text, YBL2, LA_BT)
            molDraw_ORG.Add_BreakLineY(X0_Text, YBL1, YBL2)
        Else
            molDraw_ORG.Add_Line(X0, Y0, X0, Y2, LA_BT)
        End If

        If tSlab.B_Right.A_Enable Then
            molDraw_ORG.Add_Line(X1, Y0, X1, YBR1, LA_BT)
            molDraw_ORG.Add_Line(X1, YBR1, X1_Text, YBR1, LA_BT)
            molDraw_ORG.Add_Line(X1, Y2, X1, YBR2, LA_BT)
            molDraw_ORG.Add_Line(X1, YBR2, X1_Text, YBR2, LA_BT)
            molDraw_ORG.Add_BreakLineY(X1_Text, YBR1, YBR2)
        Else
            molDraw_ORG.Add_Line(X1, Y0, X1, Y2, LA_BT)
        End If

        ' The axis line sits Dx from the left face and runs from 2.7 small text heights above the
        ' top face to 4.2 below the bottom face.
        molDraw_ORG.Add_Line(X_BC, Y1_Leg, X_BC, Y2_Leg, LA_TRUC)

        ' If the axis lies strictly between the faces, two face-to-axis dimensions take the first
        ' tier, the overall width moves to the second tier, and the bubble drops one tier lower.
        ' Otherwise only the nearer outside face is dimensioned to the axis, or none if the axis
        ' is on a face.
        If (X0 < X_BC) And (X1 > X_BC) Then
            molDraw_ORG.Add_DimX_SUB(X0, X_BC, Y2_Leg, -molSYS_VAR.SYS_D_DimFoot1)
            molDraw_ORG.Add_DimX_SUB(X1, X_BC, Y2_Leg, -molSYS_VAR.SYS_D_DimFoot1)

            molDraw_ORG.Add_DimX_SUB(X0, X1, Y2_Leg, -2 * molSYS_VAR.SYS_D_DimFoot1)
            molDraw_ORG.Add_Axis_Bubble(X_BC, Y2_Leg - 2 * molSYS_VAR.SYS_D_DimFoot1 - 0.64 * molSYS_VAR.SYS_D_TextH_SM - molSYS_VAR.SYS_D_TextH_MID, tAxis_Label, True)
        Else
            If X0 > X_BC Then
                molDraw_ORG.Add_DimX_SUB(X0, X_BC, Y2_Leg, -molSYS_VAR.SYS_D_DimFoot1)
            ElseIf X1 < X_BC Then
                molDraw_ORG.Add_DimX_SUB(X1, X_BC, Y2_Leg, -molSYS_VAR.SYS_D_DimFoot1)
            End If

            molDraw_ORG.Add_DimX_SUB(X0, X1, Y2_Leg, -molSYS_VAR.SYS_D_DimFoot1)
            molDraw_ORG.Add_Axis_Bubble(X_BC, Y2_Leg - molSYS_VAR.SYS_D_DimFoot1 - 0.64 * molSYS_VAR.SYS_D_TextH_SM - molSYS_VAR.SYS_D_TextH_MID, tAxis_Label, False)
        End If

        Dim Num_Bar_Mid_Typical_Max, Num_Bar_Mid_Typical_Each_Side As Integer
        Dim Num_Bar_Mid_Typical_Each_Side_Remainder As Integer
        Dim Interval_Bar_Mid As Decimal
        ' The side-bar count comes from the unscaled depth. It is split into a per-side count plus
        ' a remainder of 0 or 1; for example, 3 bars gives 1 per side with remainder 1.
        Num_Bar_Mid_Typical_Max = Return_Bar_Mid_Typical_Num(H / molSYS_VAR.SYS_Draw_Scale_factor)
        Num_Bar_Mid_Typical_Each_Side = Int(Num_Bar_Mid_Typical_Max / 2)
        Num_Bar_Mid_Typical_Each_Side_Remainder = Num_Bar_Mid_Typical_Max - 2 * Num_Bar_Mid_Typical_Each_Side

        ' The spacing divides the scaled depth into count+1 gaps, rounded by Round_10_Lower.
        Interval_Bar_Mid = Round_10_Lower(H / (Num_Bar_Mid_Typical_Max + 1))

        ' With no side bars, only the overall depth is dimensioned.
        If Num_Bar_Mid_Typical_Max = 0 Then
            molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y0, Y2, molSYS_VAR.SYS_D_DimFoot2)
        Else


            Dim Y_BC_Mid As Decimal
            Y_BC_Mid = (Y0 + Y2) / 2

            ' An odd count puts a bar at mid-depth, and the intervals chain outward from it. For
            ' example, with 3 bars and spacing 100, the chain is mid to mid±100, then each face to
            ' mid±100.
            If Num_Bar_Mid_Typical_Each_Side_Remainder = 1 Then
                Dim i As Integer
                For i = 1 To Num_Bar_Mid_Typical_Each_Side
                    molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y_BC_Mid + (i - 1) * Interval_Bar_Mid, Y_BC_Mid + i * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
                    molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y_BC_Mid - (i - 1) * Interval_Bar_Mid, Y_BC_Mid - i * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)

                Next i
                molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y0, Y_BC_Mid + Num_Bar_Mid_Typical_Each_Side * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
                molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y2, Y_BC_Mid - Num_Bar_Mid_Typical_Each_Side * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)

            Else
                ' An even count straddles mid-depth by half a spacing, and the loop adds further
                ' intervals from the second pair on. For example, with 4 bars and spacing 100, the
                ' chain is mid±50, then 50 to 150 each way, then each face to mid±150. With 2
                ' bars, the loop does not run.
                molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y_BC_Mid - 0.5 * Interval_Bar_Mid, Y_BC_Mid + 0.5 * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
                Dim i As Integer
                For i = 2 To Num_Bar_Mid_Typical_Each_Side
                    molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y_BC_Mid + (i - 1.5) * Interval_Bar_Mid, Y_BC_Mid + (i - 0.5) * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
                    molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y_BC_Mid - (i - 1.5) * Interval_Bar_Mid, Y_BC_Mid - (i - 0.5) * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)

                Next i
                molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y0, Y_BC_Mid + (Num_Bar_Mid_Typical_Each_Side - 0.5) * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
                molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y2, Y_BC_Mid - (Num_Bar_Mid_Typical_Each_Side - 0.5) * Interval_Bar_Mid, molSYS_VAR.SYS_D_DimFoot2)
            End If
            ' The overall depth goes on an outer tier, DimFoot1 beyond the chain, so the two do
            ' not overlap.
            molDraw_ORG.Add_DimY_SUB(X1_Text + mdl_Thep_Dam.MD_N, Y0, Y2, molSYS_VAR.SYS_D_DimFoot2 + molSYS_VAR.SYS_D_DimFoot1)


        End If


        ' The frame is a closed rectangle 2000 scaled wide, centred on Xo, with its top 700 scaled
        ' above the top face; the fifth point repeats the first to close the outline.
        Dim pts As ArrayList
        pts = New ArrayList


        pts.Add(New Point2d(CDbl(Xo - D_Rec_2 / 2), CDbl(Yo + D_Rec_1)))
        pts.Add(New Point2d(CDbl(Xo + D_Rec_2 / 2), CDbl(Yo + D_Rec_1)))
        pts.Add(New Point2d(CDbl(Xo + D_Rec_2 / 2), CDbl(Yo + D_Rec_1 - D_Rec_Height)))
        pts.Add(New Point2d(CDbl(Xo - D_Rec_2 / 2), CDbl(Yo + D_Rec_1 - D_Rec_Height)))
        pts.Add(New Point2d(CDbl(Xo - D_Rec_2 / 2), CDbl(Yo + D_Rec_1)))

        molDraw_ORG.Add_PLine(pts, LA_KHAC)
    End Sub
End Module
