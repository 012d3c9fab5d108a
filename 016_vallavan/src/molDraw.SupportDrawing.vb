' Draws the outline of every support node from index 0 to Span_Num around the beam ends, then a
' dimension chain and an axis bubble under each support. Each pass reads Support_List(i).A_Type
' and takes one Select Case branch. X positions are Xo plus the XL_Node, XR_Node and X_Node
' offsets. Beam heights come from Span_List, where support i sits between Span_List(i) on its left
' and Span_List(i + 1) on its right. Max_Y, Min_Y, the LA_ layer names and the SYS_ sizes are
' module state that is read here and never set. All geometry goes out through the module's Add_
' helpers.
Imports Acad = Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors

Imports System
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module molDraw
    ''' <summary>
    ''' Xo and Yo are the drawing origin: every x is Xo plus a node offset and every beam height is
    ''' Yo plus a section's D_Dy. Both parameters are untyped, so the sums are evaluated late-bound
    ''' as Object and then stored in Decimal locals.
    ''' </summary>
    Public Sub Draw_Support(ByVal Xo, ByVal Yo)
        Dim i As Integer
        ' Holds the support's C_Axis_Label, refreshed at the end of each pass and handed to
        ' Add_Axis_Bubble.
        Dim Cur_Support_Label As molSYS_TYPE.Axis_Label_Info

        ' Runs Span_Num + 1 times, once per support. The first support reads only Span_List(1) and
        ' the last only Span_List(Span_Num), so Span_List needs entries 1 through Span_Num. With
        ' Span_Num = 0 the loop still runs once, and the first-support branches read Span_List(1).
        For i = 0 To Span_Num
            ' There is no Case Else. A support whose A_Type matches no case gets no outline and no
            ' dimensions, only the axis bubble after End Select.
            Select Case Support_List(i).A_Type
                ' Solid faces run between the beam and the Max_Y and Min_Y limits, leaving a gap
                ' where each beam end meets the face. LA_DUT marks go inside that gap, and break
                ' lines cap the top and bottom.
                Case Node.Columnn
                    Dim Xo_Left As Decimal
                    Dim Xo_Center As Decimal
                    Dim Xo_Right As Decimal
                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal

                    ' Absolute x of the left face, right face and axis. The axis may fall outside
                    ' the two faces; the dimension code after End If clamps it.
                    Xo_Left = Xo + XL_Node(i)
                    Xo_Right = Xo + XR_Node(i)
                    Xo_Center = Xo + X_Node(i)

                    ' The i = 0 test comes before i = Span_Num, so when there is only one support
                    ' the first-support form wins. The first support has a beam only on its right,
                    ' so its left face is one unbroken line from Max_Y to Min_Y.
                    If i = 0 Then
                        Add_Line(Xo_Left, Max_Y, Xo_Left, Min_Y, LA_BT)
                        '---THEM DM PHAN CAT THEP

                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        ' The beam top is Yo + D_Dy and the bottom is that top less the depth B_H.
                        ' Example: Yo 0, D_Dy 0 and B_H 500 give a top of 0 and a bottom of -500.
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)

                        ' The right face is drawn in two pieces, above the beam top and below the
                        ' beam bottom, so no solid line crosses the beam end.
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Max_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)

                        ' Dashed marks inside the beam gap: one from the beam top down by C_Cf,
                        ' one from the beam bottom to C_Cf + B_Hf below the top. Example: top 0,
                        ' bottom -500, C_Cf 0 and B_Hf 100 give a zero-length first mark and a
                        ' second mark from -500 up to -100.
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    ElseIf i = Span_Num Then
                        Add_Line(Xo_Right, Max_Y, Xo_Right, Min_Y, LA_BT)
                        '---THEM DM PHAN CAT THEP
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Max_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                    Else
                        '---THEM DM PHAN CAT THEP

                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        ' For an interior support, the left face is cut for span i's beam and the
                        ' right face for span i + 1's beam. Each uses its own depth, so beams of
                        ' different depth meet the two faces at different heights.
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Max_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)


                        ' The same locals are reused for the right-hand span, overwriting the
                        ' left-span values once those lines are already drawn.
                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Max_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    End If
                    ' Break lines across the full face width at both limits show the support cut
                    ' off above and below.
                    Add_BreakLineX(Xo_Left, Xo_Right, Max_Y)
                    Add_BreakLineX(Xo_Left, Xo_Right, Min_Y)

                    Dim Xo_MIN As Decimal
                    Dim Xo_MID As Decimal
                    Dim Xo_MAX As Decimal
                    ' MIN is the leftmost of the left face and axis, MAX the rightmost of the
                    ' right face and axis, and MID the axis clamped into the face range. Example:
                    ' faces at 100 and 300 with the axis at 350 give pieces 100–300 and 300–350.
                    ' An axis at 200 gives 100–200 and 200–300.
                    Xo_MIN = Min(Xo_Left, Xo_Center)
                    Xo_MAX = Max(Xo_Right, Xo_Center)
                    If Xo_Center < Xo_Left Then
                        Xo_MID = Xo_Left
                    ElseIf Xo_Center > Xo_Right Then
                        Xo_MID = Xo_Right
                    Else
                        Xo_MID = Xo_Center
                    End If
                    ' Both pieces sit at Min_Y - SYS_DB_H4 with the same last argument, and every
                    ' case uses this row. The chains of all supports therefore line up on one row
                    ' under the drawing.
                    Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                ' Wall_Start draws exactly as the Column case: the same faces, beam gaps, dashed
                ' marks, break lines and dimension chain.
                Case Node.Wall_Start
                    Dim Xo_Left As Decimal
                    Dim Xo_Center As Decimal
                    Dim Xo_Right As Decimal
                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal

                    Xo_Left = Xo + XL_Node(i)
                    Xo_Right = Xo + XR_Node(i)
                    Xo_Center = Xo + X_Node(i)

                    If i = 0 Then
                        Add_Line(Xo_Left, Max_Y, Xo_Left, Min_Y, LA_BT)
                        '---THEM DM PHAN CAT THEP

                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)

                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Max_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)

                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    ElseIf i = Span_Num Then
                        Add_Line(Xo_Right, Max_Y, Xo_Right, Min_Y, LA_BT)
                        '---THEM DM PHAN CAT THEP
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Max_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                    Else
                        '---THEM DM PHAN CAT THEP

                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Max_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)


                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Max_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    End If
                    ' Break lines at both vertical limits, as in the Column case.
                    Add_BreakLineX(Xo_Left, Xo_Right, Max_Y)
                    Add_BreakLineX(Xo_Left, Xo_Right, Min_Y)

                    Dim Xo_MIN As Decimal
                    Dim Xo_MID As Decimal
                    Dim Xo_MAX As Decimal
                    ' This is the Column case's clamp. When the axis equals a face, MID equals
                    ' that face.
                    Xo_MIN = Min(Xo_Left, Xo_Center)
                    Xo_MAX = Max(Xo_Right, Xo_Center)
                    If Xo_Center < Xo_Left Then
                        Xo_MID = Xo_Left
                    ElseIf Xo_Center > Xo_Right Then
                        Xo_MID = Xo_Right
                    Else
                        Xo_MID = Xo_Center
                    End If
                    Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                ' The beam end is drawn as a closed dashed box between the faces, and solid lines
                ' run only on the face toward the span. Only i = 0 is the left-end form. Every
                ' other index, interior ones included, takes the Else form and reads Span_List(i)
                ' alone.
                Case Node.Sticker_Right
                    Dim Xo_Left As Decimal
                    Dim Xo_Right As Decimal
                    Dim Xo_Span_Label As Decimal
                    Dim Xo_Center As Decimal
                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal
                    If i = 0 Then
                        Xo_Left = Xo + XL_Node(i)
                        Xo_Right = Xo + XR_Node(i)
                        ' Xo_Span_Label lies 2 * SYS_D_TextH_SM outside the left face. The
                        ' horizontal break lines start there, and the vertical break line is drawn
                        ' at it, so the cut edge stands clear of the box.
                        Xo_Span_Label = Xo + XL_Node(i) - 2 * SYS_D_TextH_SM
                        Xo_Center = Xo + X_Node(i)
                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        ' The right face keeps the usual dashed gap marks. The left face is dashed
                        ' between beam top and bottom, and dashed top and bottom edges close the
                        ' box.
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Bottom_Beam, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Right, Yo_Top_Beam, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam, LA_DUT)
                        ' The solid right face rises from the beam top to Max_Y and falls from the
                        ' beam bottom to Min_Y.
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Max_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)

                        Add_BreakLineX(Xo_Span_Label, Xo_Right, Max_Y)
                        Add_BreakLineX(Xo_Span_Label, Xo_Right, Min_Y)

                        Add_BreakLineY(Xo_Span_Label, Max_Y, Min_Y)

                        Dim Xo_MIN As Decimal
                        Dim Xo_MID As Decimal
                        Dim Xo_MAX As Decimal
                        Xo_MIN = Min(Xo_Left, Xo_Center)
                        Xo_MAX = Max(Xo_Right, Xo_Center)
                        ' The <= and >= tests pick the same MID as < and > in the other cases,
                        ' because a tie yields the face value either way.
                        If Xo_Center <= Xo_Left Then
                            Xo_MID = Xo_Left
                        ElseIf Xo_Center >= Xo_Right Then
                            Xo_MID = Xo_Right
                        Else
                            Xo_MID = Xo_Center
                        End If
                        Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        ' Only this first-support form adds a third, overall MIN-to-MAX dimension
                        ' above the drawing at Max_Y + SYS_DB_H1.
                        Add_DimX(Xo_MIN, Xo_MAX, Max_Y + SYS_DB_H1, SYS_D_DimFoot2)
                    Else
                        Xo_Left = Xo + XL_Node(i)
                        Xo_Right = Xo + XR_Node(i)
                        ' Mirrored: the label x lies 2 * SYS_D_TextH_SM right of the right face,
                        ' and the break lines run from the left face out to it.
                        Xo_Span_Label = Xo + XR_Node(i) + 2 * SYS_D_TextH_SM
                        Xo_Center = Xo + X_Node(i)
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                        ' Here the dashed box is closed on the right face, while the solid lines
                        ' and dashed gap marks go on the left face toward span i.
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Bottom_Beam, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Right, Yo_Top_Beam, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Max_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)

                        Add_BreakLineX(Xo_Left, Xo_Span_Label, Max_Y)
                        Add_BreakLineX(Xo_Left, Xo_Span_Label, Min_Y)

                        Add_BreakLineY(Xo_Span_Label, Max_Y, Min_Y)

                        Dim Xo_MIN As Decimal
                        Dim Xo_MID As Decimal
                        Dim Xo_MAX As Decimal
                        Xo_MIN = Min(Xo_Left, Xo_Center)
                        Xo_MAX = Max(Xo_Right, Xo_Center)
                        If Xo_Center <= Xo_Left Then
                            Xo_MID = Xo_Left
                        ElseIf Xo_Center >= Xo_Right Then
                            Xo_MID = Xo_Right
                        Else
                            Xo_MID = Xo_Center
                        End If
                        ' This form draws only the two-piece chain, with no overall dimension
                        ' above.
                        Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    End If

                ' The support has its own section, taken from Support_List(i).B_Section and drawn
                ' as solid top and bottom edges between the faces. The faces join the support's
                ' top and bottom to the beam top and bottom instead of running to Max_Y and Min_Y.
                ' No break lines are drawn.
                Case Node.Rib_HSpandrel   '2 SUON 2 BEN DAM
                    Dim Xo_Left As Decimal
                    Dim Xo_Right As Decimal
                    Dim Xo_Center As Decimal
                    Xo_Left = Xo + XL_Node(i)
                    Xo_Right = Xo + XR_Node(i)
                    Xo_Center = Xo + X_Node(i)

                    Dim Yo_Top_Support As Decimal
                    Dim Yo_Bottom_Support As Decimal
                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal

                    'GHI PHAN SUON COT
                    Yo_Top_Support = Yo + Support_List(i).B_Section.D_Dy
                    ' The support section follows the beam rule: its top is Yo + D_Dy and its
                    ' bottom is that top less B_H.
                    Yo_Bottom_Support = Yo + (Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H)
                    Add_Line(Xo_Left, Yo_Top_Support, Xo_Right, Yo_Top_Support, LA_BT)
                    Add_Line(Xo_Left, Yo_Bottom_Support, Xo_Right, Yo_Bottom_Support, LA_BT)

                    '---THEM DM PHAN CAT THEP
                    If i = 0 Then
                        ' The first support closes its left face between its own top and bottom,
                        ' since no beam meets that side.
                        Add_Line(Xo_Left, Yo_Top_Support, Xo_Left, Yo_Bottom_Support, LA_BT)

                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)

                        ' The right face joins the support top to the beam top and the support
                        ' bottom to the beam bottom. When the two tops coincide, that line has
                        ' zero length.
                        Add_Line(Xo_Right, Yo_Top_Support, Xo_Right, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Support, Xo_Right, Yo_Bottom_Beam, LA_BT)

                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    ElseIf i = Span_Num Then
                        ' The last support closes its right face instead, and its left face meets
                        ' span i.
                        Add_Line(Xo_Right, Yo_Top_Support, Xo_Right, Yo_Bottom_Support, LA_BT)

                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        Add_Line(Xo_Left, Yo_Top_Support, Xo_Left, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Support, Xo_Left, Yo_Bottom_Beam, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                    Else
                        '---THEM DM PHAN CAT THEP

                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        ' Interior: the left face connects the support section to span i and the
                        ' right face connects it to span i + 1.
                        Add_Line(Xo_Left, Yo_Top_Support, Xo_Left, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Support, Xo_Left, Yo_Bottom_Beam, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)


                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Right, Yo_Top_Support, Xo_Right, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Support, Xo_Right, Yo_Bottom_Beam, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    End If

                    Dim Xo_MIN As Decimal
                    Dim Xo_MID As Decimal
                    Dim Xo_MAX As Decimal
                    ' This chain is built the same way as in the Column case, at the same shared
                    ' row.
                    Xo_MIN = Min(Xo_Left, Xo_Center)
                    Xo_MAX = Max(Xo_Right, Xo_Center)
                    If Xo_Center <= Xo_Left Then
                        Xo_MID = Xo_Left
                    ElseIf Xo_Center >= Xo_Right Then
                        Xo_MID = Xo_Right
                    Else
                        Xo_MID = Xo_Center
                    End If
                    Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                ' Drawn like Rib_HSpandrel but with only two forms. At i = 0 the left face is
                ' closed. Any other index closes the right face and reads only Span_List(i). An
                ' optional rounded outline and note follow.
                Case Node.Rib_HSticker_Cantilever
                    Dim Xo_Left As Decimal
                    Dim Xo_Right As Decimal
                    Dim Xo_Center As Decimal
                    Xo_Left = Xo + XL_Node(i)
                    Xo_Right = Xo + XR_Node(i)
                    Xo_Center = Xo + X_Node(i)

                    Dim Xo_SL1 As Decimal
                    Dim Xo_SL2 As Decimal
                    Dim Yo_Top_Support As Decimal
                    Dim Yo_Bottom_Support As Decimal

                    'GHI PHAN SUON COT
                    Yo_Top_Support = Yo + Support_List(i).B_Section.D_Dy
                    Yo_Bottom_Support = Yo + (Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H)
                    Add_Line(Xo_Left, Yo_Top_Support, Xo_Right, Yo_Top_Support, LA_BT)
                    Add_Line(Xo_Left, Yo_Bottom_Support, Xo_Right, Yo_Bottom_Support, LA_BT)

                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal
                    If i = 0 Then
                        Add_Line(Xo_Left, Yo_Top_Support, Xo_Left, Yo_Bottom_Support, LA_BT)
                        '---THEM DM PHAN CAT THEP
                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Right, Yo_Top_Support, Xo_Right, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Support, Xo_Right, Yo_Bottom_Beam, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                    Else
                        Add_Line(Xo_Right, Yo_Top_Support, Xo_Right, Yo_Bottom_Support, LA_BT)
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Add_Line(Xo_Left, Yo_Top_Support, Xo_Left, Yo_Top_Beam, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Support, Xo_Left, Yo_Bottom_Beam, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                    End If

                    ' Xo_SL1 and Xo_SL2 lie SYS_Bar_Ao1 beyond the faces. Yo_Top and Yo_Bot lie
                    ' SYS_Bar_Ao1 beyond the top and bottom of the beam last set by the branch
                    ' above. These four values bound the optional outline.
                    Xo_SL1 = Xo_Left - SYS_Bar_Ao1
                    Xo_SL2 = Xo_Right + SYS_Bar_Ao1
                    Dim Yo_Top As Decimal
                    Dim Yo_Bot As Decimal
                    Yo_Top = Yo_Top_Beam + SYS_Bar_Ao1
                    Yo_Bot = Yo_Bottom_Beam - SYS_Bar_Ao1

                    ' Only when D_Has_Stirrup_Typical is set: four LA_DUT sides, each shortened by
                    ' MD_N at both ends, and four arcs of radius MD_N form a rectangle with
                    ' rounded corners.
                    If Support_List(i).D_Has_Stirrup_Typical Then
                        Add_Line(Xo_SL1, Yo_Top - MD_N, Xo_SL1, Yo_Bot + MD_N, LA_DUT)
                        Add_Line(Xo_SL2, Yo_Top - MD_N, Xo_SL2, Yo_Bot + MD_N, LA_DUT)
                        Add_Line(Xo_SL1 + MD_N, Yo_Top, Xo_SL2 - MD_N, Yo_Top, LA_DUT)
                        Add_Line(Xo_SL1 + MD_N, Yo_Bot, Xo_SL2 - MD_N, Yo_Bot, LA_DUT)
                        ' Each arc centre sits MD_N in from its corner, and each sweeps the
                        ' 90-degree quadrant facing that corner, so its ends meet the two
                        ' shortened sides.
                        Add_Arc(Xo_SL1 + MD_N, Yo_Top - MD_N, MD_N, 90, 180, LA_DUT)
                        Add_Arc(Xo_SL2 - MD_N, Yo_Top - MD_N, MD_N, 0, 90, LA_DUT)
                        Add_Arc(Xo_SL2 - MD_N, Yo_Bot + MD_N, MD_N, 270, 360, LA_DUT)
                        Add_Arc(Xo_SL1 + MD_N, Yo_Bot + MD_N, MD_N, 180, 270, LA_DUT)


                        Dim H_Chu As Decimal
                        ' H_Chu is the leader's rise: 2 * SYS_D_TextH_SM less SYS_Bar_Ao1.
                        ' Example: a text height of 2.5 and Bar_Ao1 of 1 give H_Chu 4. The leader
                        ' then climbs 4 over a run of 2 and goes flat for 30.
                        H_Chu = 2 * SYS_D_TextH_SM - SYS_Bar_Ao1

                        If i = 0 Then
                            ' At the first support the leader starts on the outline top, 3.2 text
                            ' heights right of the left face. It rises to the right, then runs 12
                            ' text heights further right. The note starts just past the elbow,
                            ' 0.24 text heights in and 0.32 above the flat run.
                            Add_PLine2(Xo_Left + 3.2 * SYS_D_TextH_SM, Yo_Top, Xo_Left + 3.2 * SYS_D_TextH_SM + 0.5 * H_Chu, Yo_Top + H_Chu, Xo_Left + 3.2 * SYS_D_TextH_SM + 0.5 * H_Chu + 12 * SYS_D_TextH_SM, Yo_Top + H_Chu, LA_KHAC)
                            Add_Text_L_SMText_With_WF(Xo_Left + 3.2 * SYS_D_TextH_SM + 0.5 * H_Chu + 0.24 * SYS_D_TextH_SM, (Yo_Top + H_Chu) + 0.32 * SYS_D_TextH_SM, "XEM CHI TIẾT GIA CƯỜNG", 0.65)
                        Else
                            ' Elsewhere the leader mirrors leftward from the right face. The
                            ' note's x is the far end of the flat run, 12 text heights left of the
                            ' elbow.
                            Add_PLine2(Xo_Right - 3.2 * SYS_D_TextH_SM, Yo_Top, Xo_Right - 3.2 * SYS_D_TextH_SM - 0.5 * H_Chu, Yo_Top + H_Chu, Xo_Right - 3.2 * SYS_D_TextH_SM - 0.5 * H_Chu - 12 * SYS_D_TextH_SM, Yo_Top + H_Chu, LA_KHAC)
                            Add_Text_L_SMText_With_WF(Xo_Right - 3.2 * SYS_D_TextH_SM - 0.5 * H_Chu - 12 * SYS_D_TextH_SM, (Yo_Top + H_Chu) + 0.32 * SYS_D_TextH_SM, "XEM CHI TIẾT GIA CƯỜNG", 0.65)
                        End If
                    End If

                    Dim Xo_MIN As Decimal
                    Dim Xo_MID As Decimal
                    Dim Xo_MAX As Decimal
                    ' The dimension chain is the same as in every other case.
                    Xo_MIN = Min(Xo_Left, Xo_Center)
                    Xo_MAX = Max(Xo_Right, Xo_Center)
                    If Xo_Center <= Xo_Left Then
                        Xo_MID = Xo_Left
                    ElseIf Xo_Center >= Xo_Right Then
                        Xo_MID = Xo_Right
                    Else
                        Xo_MID = Xo_Center
                    End If
                    Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                Case Node.Capp
                    Dim Xo_Center As Decimal
                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    If i = 0 Then
                        ' This case draws only one line at the centre, with no break lines or
                        ' dimensions. At i = 0 the depth comes from Span_List(1). Elsewhere the x
                        ' position comes from this node, X_Node(i), and the depth from
                        ' Span_List(i).
                        Xo_Center = Xo + X_Node(0)
                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Center, Yo_Top_Beam, Xo_Center, Yo_Bottom_Beam, LA_BT)
                    Else
                        Xo_Center = Xo + X_Node(i)
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Add_Line(Xo_Center, Yo_Top_Beam, Xo_Center, Yo_Bottom_Beam, LA_BT)
                    End If

                ' Faces run only down to Min_Y, and a solid cap closes the top. Only one break
                ' line is drawn, at Min_Y; none is drawn at Max_Y.
                Case Node.Footing   'Ve nhu cot, Cao Do khong Chinh Xac
                    Dim Xo_Left As Decimal
                    Dim Xo_Right As Decimal
                    Dim Xo_Center As Decimal
                    Xo_Left = Xo + XL_Node(i)
                    Xo_Right = Xo + XR_Node(i)
                    Xo_Center = Xo + X_Node(i)

                    Dim Yo_Top_Beam As Decimal
                    Dim Yo_Bottom_Beam As Decimal
                    Dim Yo_Top_Beam_Shadow As Decimal
                    Dim Yo_Bottom_Beam_Shadow As Decimal
                    If i = 0 Then
                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        ' At the first support the left face runs unbroken from the beam top down
                        ' to Min_Y. The right face starts at the beam bottom, leaving the beam gap
                        ' above for the dashed marks. The solid line across at beam top closes the
                        ' outline.
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Min_Y, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Right, Yo_Top_Beam, LA_BT)
                        Add_BreakLineX(Xo_Left, Xo_Right, Min_Y)
                    ElseIf i = Span_Num Then
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        ' The last support mirrors this, with the unbroken face on the right and
                        ' the gap marks on the left.
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Min_Y, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Right, Yo_Top_Beam, LA_BT)
                        Add_BreakLineX(Xo_Left, Xo_Right, Min_Y)
                    Else
                        Dim Yo_Top_Max As Decimal
                        ' Yo_Top_Max is the higher of the two beam tops, and the cap is drawn
                        ' there. Example: span i's top at Yo and span i + 1's top at Yo + 200 give
                        ' Yo_Top_Max = Yo + 200. The left face then climbs 200 from span i's top,
                        ' and the right face's upper piece has zero length.
                        Yo_Top_Max = Max(Yo + Span_List(i).B_Section.D_Dy, Yo + Span_List(i + 1).B_Section.D_Dy)
                        Yo_Top_Beam = Yo + Span_List(i).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Max, LA_BT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Left, Yo_Top_Beam, Xo_Left, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Left, Yo_Bottom_Beam, Xo_Left, Yo_Bottom_Beam_Shadow, LA_DUT)

                        Yo_Top_Beam = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yo_Bottom_Beam = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Max, LA_BT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Min_Y, LA_BT)
                        Yo_Top_Beam_Shadow = Yo_Top_Beam - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Yo_Bottom_Beam_Shadow = Yo_Top_Beam - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)
                        Add_Line(Xo_Right, Yo_Top_Beam, Xo_Right, Yo_Top_Beam_Shadow, LA_DUT)
                        Add_Line(Xo_Right, Yo_Bottom_Beam, Xo_Right, Yo_Bottom_Beam_Shadow, LA_DUT)
                        ' The cap sits at the higher top, so the shorter beam's face reaches up to
                        ' it.
                        Add_Line(Xo_Left, Yo_Top_Max, Xo_Right, Yo_Top_Max, LA_BT)
                        Add_BreakLineX(Xo_Left, Xo_Right, Min_Y)
                    End If

                    Dim Xo_MIN As Decimal
                    Dim Xo_MID As Decimal
                    Dim Xo_MAX As Decimal
                    ' Same clamp and chain as the Column case.
                    Xo_MIN = Min(Xo_Left, Xo_Center)
                    Xo_MAX = Max(Xo_Right, Xo_Center)
                    If Xo_Center < Xo_Left Then
                        Xo_MID = Xo_Left
                    ElseIf Xo_Center > Xo_Right Then
                        Xo_MID = Xo_Right
                    Else
                        Xo_MID = Xo_Center
                    End If
                    Add_DimX(Xo_MIN, Xo_MID, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    Add_DimX(Xo_MID, Xo_MAX, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
            End Select
            ' This runs after End Select for every index, whatever the type. The bubble sits below
            ' the dimension row at Min_Y - SYS_DB_H4, less twice SYS_D_DimFoot1, less
            ' SYS_D_TextH_MID, less 0.64 SYS_D_TextH_SM. Its x is always the axis X_Node(i), even
            ' where the clamp moved MID to a face.
            Cur_Support_Label = Support_List(i).C_Axis_Label
            Add_Axis_Bubble(Xo + X_Node(i),
                            (Min_Y - SYS_DB_H4) _
                            - (2 * SYS_D_DimFoot1) _
                            - SYS_D_TextH_MID _
                            - 0.64 * SYS_D_TextH_SM,
                            Cur_Support_Label, False)
        Next
    End Sub
End Module
