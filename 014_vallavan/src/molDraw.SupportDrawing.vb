' Draws every support of a run of spans, one loop pass per support index from 0 to Span_Num, by
' calling the molDraw_ORG drawing helpers. Each support's A_Type chooses a drawing pattern. The
' patterns combine solid and dashed outlines, break-line symbols, chained horizontal dimensions
' and, for one type, a rounded stirrup loop with a leader note. All geometry comes from shared
' module state: XL_Node, XR_Node and X_Node give each support's left face, right face and
' reference point, Span_List gives the adjoining spans' section and slab values, and Max_Y and
' Min_Y bound the drawn height. Those globals and the SYS_ sizes must be filled before
' Draw_Support runs, since it reads them and does not check them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Colors
Imports System.Windows
Imports Autodesk.AutoCAD.Windows.Data


Imports sxcad.molSYS_VAR
Imports sxcad.molSYS_TYPE

Partial Module molDraw

#Region "VE MAT DUNG"

    ''' <summary>
    ''' VE MAT BANG DAM, GHI CHU DAM
    ''' </summary>
    Public Sub Draw_Support(ByVal Xo, ByVal Yo)
        ' Yif and Yjf hold a span's top and bottom (Yo + D_Dy, and that minus B_H). Yit and Yjt
        ' hold the same pair taken from Span_List in type 3 and from the support's own B_Section
        ' in types 4 and 5. Every variable is declared outside the loop, so a value left unset in
        ' one pass keeps the previous pass's value. Xo and Yo have no declared type, so they
        ' arrive as Object and each sum with them is resolved at run time.
        Dim Yif As Decimal
        Dim A_Axis_Info As Axis_Label_Info
        Dim X_Start, X_End As Decimal
        Dim X_Pick As Decimal
        Dim X_Dim_Min, X_Dim_Max, X_Dim As Decimal
        Dim Yit, Yjt As Decimal
        Dim Yjf As Decimal
        ' Y_Slab_Bot is the span top lowered by C_Cf, and Y_Slab_Bot_Fat is lowered by B_Hf +
        ' C_Cf. For example, Yif 1000, C_Cf 20 and B_Hf 100 give 980 and 880.
        Dim Y_Slab_Bot, Y_Slab_Bot_Fat As Decimal

        ' Support i lies between Span_List(i) and Span_List(i + 1). The first support reads only
        ' span 1, the last reads only span Span_Num, and inner supports read both. Span_List must
        ' therefore hold entries 1 to Span_Num, and Support_List and the node arrays must hold
        ' entries 0 to Span_Num. With Span_Num = 0 the single support takes the first-support
        ' branch and still reads Span_List(1).
        For i = 0 To Span_Num
            ' An A_Type outside 1 to 7 matches no Case, so that support gets only the axis bubble
            ' drawn after the Select.
            Select Case Support_List(i).A_Type
                ' Type 1 draws faces over the full height from Max_Y to Min_Y. A face that meets a
                ' span is split into a part above that span's top and a part below its bottom, and
                ' dashed slab marks are placed in the gap.
                Case 1
                    X_Start = Xo + XL_Node(i)
                    X_End = Xo + XR_Node(i)
                    X_Pick = Xo + X_Node(i)

                    ' At the first support the outer left face is drawn unbroken, and only the
                    ' right face meets span 1.
                    If i = 0 Then
                        molDraw_ORG.Add_Line(X_Start, Max_Y, X_Start, Min_Y, "LA.BT")
                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")

                        ' The slab marks use the A_Left slab data of the span that meets this
                        ' face, even though that span lies to the right of the support.
                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        ' The dashed marks run from the span top down to Y_Slab_Bot and from the
                        ' span bottom to Y_Slab_Bot_Fat, both on the face line.
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")

                    ElseIf i = Span_Num Then

                        ' The last support mirrors the first: its right face is unbroken, and its
                        ' left face meets Span_List(Span_Num).
                        molDraw_ORG.Add_Line(X_End, Max_Y, X_End, Min_Y, "LA.BT")
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                    Else
                        ' Inner supports split both faces, the left face at span i's depth and the
                        ' right face at span i + 1's depth. Spans of different depth therefore
                        ' leave gaps at different heights.
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")
                    End If

                    ' Break-line symbols cross the support width at both ends of its drawn height.
                    molDraw_ORG.Add_BreakLineX(X_Start, X_End, Max_Y)
                    molDraw_ORG.Add_BreakLineX(X_Start, X_End, Min_Y)

                    ' X_Dim is X_Pick clamped between the faces, and the outer ends widen to
                    ' include X_Pick, so the two dimensions always meet at X_Dim. For example,
                    ' with faces at 100 and 500: X_Pick 300 gives 100-300 and 300-500; X_Pick 50
                    ' gives 50-100 and 100-500; X_Pick 600 gives 100-500 and 500-600.
                    X_Dim_Min = Math.Min(X_Start, X_Pick)
                    X_Dim_Max = Math.Max(X_End, X_Pick)
                    If X_Pick < X_Start Then
                        X_Dim = X_Start
                    ElseIf X_Pick > X_End Then
                        X_Dim = X_End
                    Else
                        X_Dim = X_Pick
                    End If

                    ' Both chained dimensions sit on the line Min_Y - SYS_DB_H4 and use the foot
                    ' value -SYS_D_DimFoot1. The axis bubble placed after the Select is pushed a
                    ' further 2 * SYS_D_DimFoot1 down to clear them.
                    molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                ' Type 2 repeats type 1 step for step, so a change to either type has to be made
                ' in both for them to keep drawing alike.
                Case 2

                    X_Start = Xo + XL_Node(i)
                    X_End = Xo + XR_Node(i)
                    X_Pick = Xo + X_Node(i)

                    If i = 0 Then
                        molDraw_ORG.Add_Line(X_Start, Max_Y, X_Start, Min_Y, "LA.BT")
                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")

                    ElseIf i = Span_Num Then

                        molDraw_ORG.Add_Line(X_End, Max_Y, X_End, Min_Y, "LA.BT")
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                    Else
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")
                    End If

                    molDraw_ORG.Add_BreakLineX(X_Start, X_End, Max_Y)
                    molDraw_ORG.Add_BreakLineX(X_Start, X_End, Min_Y)

                    X_Dim_Min = Math.Min(X_Start, X_Pick)
                    X_Dim_Max = Math.Max(X_End, X_Pick)
                    If X_Pick < X_Start Then
                        X_Dim = X_Start
                    ElseIf X_Pick > X_End Then
                        X_Dim = X_End
                    Else
                        X_Dim = X_Pick
                    End If
                    molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                ' Type 3 draws an end support whose outer side is replaced by a vertical break
                ' line set 2 * SYS_D_TextH_SM beyond the outer face. It has only two branches, so
                ' every support other than index 0 is drawn as a right-hand end that reads
                ' Span_List(i).
                Case 3

                    ' X_Break_Line_L exists only inside this Case block. For i = 0 it lies left of
                    ' X_Start; otherwise it lies right of X_End. For example, with SYS_D_TextH_SM
                    ' 2.5 it sits 5 units outside the face.
                    Dim X_Break_Line_L As Decimal

                    If i = 0 Then
                        X_Start = Xo + XL_Node(i)
                        X_End = Xo + XR_Node(i)
                        X_Break_Line_L = Xo + XL_Node(i) - 2 * SYS_D_TextH_SM
                        X_Pick = Xo + X_Node(i)

                        Yit = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjt = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        Y_Slab_Bot = Yit - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yit - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjt, X_End, Y_Slab_Bot_Fat, "LA.DUT")
                        ' A dashed box spans the support at the span's depth. Its outer vertical
                        ' and its top and bottom edges are drawn here, while the inner side at
                        ' X_End gets the slab marks instead.
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yjt, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yit, X_End, Yit, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_End, Yjt, "LA.DUT")

                        ' Solid lines appear only on the span-side face, above and below the span.
                        ' The outer side has no solid face because the vertical break line stands
                        ' in for it.
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjt, X_End, Min_Y, "LA.BT")
                        ' The top and bottom break lines start at the break position rather than
                        ' at X_Start, so they also cover the margin out to the vertical break
                        ' line.
                        molDraw_ORG.Add_BreakLineX(X_Break_Line_L, X_End, Max_Y)
                        molDraw_ORG.Add_BreakLineX(X_Break_Line_L, X_End, Min_Y)
                        molDraw_ORG.Add_BreakLineY(X_Break_Line_L, Max_Y, Min_Y)

                        X_Dim_Min = Math.Min(X_Start, X_Pick)
                        X_Dim_Max = Math.Max(X_End, X_Pick)
                        ' The <= and >= tests here give the same X_Dim as the strict tests in
                        ' types 1, 2 and 7. When X_Pick equals an edge, both forms pick that edge,
                        ' and the dimension on that side has zero length.
                        If X_Pick <= X_Start Then
                            X_Dim = X_Start
                        ElseIf X_Pick >= X_End Then
                            X_Dim = X_End
                        Else
                            X_Dim = X_Pick
                        End If
                        molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        ' Only the first type 3 support gets a third, overall dimension above the
                        ' drawing at Max_Y + SYS_DB_H1, with the positive foot SYS_D_DimFoot2. It
                        ' runs from X_Dim_Min to X_Dim_Max, which is the face-to-face width
                        ' whenever X_Pick lies between the faces.
                        molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim_Max, Max_Y + SYS_DB_H1, SYS_D_DimFoot2)
                    Else
                        X_Start = Xo + XL_Node(i)
                        X_End = Xo + XR_Node(i)
                        X_Break_Line_L = Xo + XR_Node(i) + 2 * SYS_D_TextH_SM
                        X_Pick = Xo + X_Node(i)

                        Yit = Yo + Span_List(i).B_Section.D_Dy
                        Yjt = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        Y_Slab_Bot = Yit - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yit - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        ' The mirrored branch puts the slab marks on the left face toward
                        ' Span_List(i), closes the dashed box at X_End, and runs the break lines
                        ' from X_Start out to the right-hand break position. It draws no overall
                        ' dimension.
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_Start, Y_Slab_Bot_Fat, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yjt, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yit, X_End, Yit, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_End, Yjt, "LA.DUT")

                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Max_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_Start, Min_Y, "LA.BT")
                        molDraw_ORG.Add_BreakLineX(X_Start, X_Break_Line_L, Max_Y)
                        molDraw_ORG.Add_BreakLineX(X_Start, X_Break_Line_L, Min_Y)
                        molDraw_ORG.Add_BreakLineY(X_Break_Line_L, Max_Y, Min_Y)

                        X_Dim_Min = Math.Min(X_Start, X_Pick)
                        X_Dim_Max = Math.Max(X_End, X_Pick)
                        If X_Pick <= X_Start Then
                            X_Dim = X_Start
                        ElseIf X_Pick >= X_End Then
                            X_Dim = X_End
                        Else
                            X_Dim = X_Pick
                        End If
                        molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                        molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    End If

                ' Type 4 is bounded by the support's own section instead of Max_Y and Min_Y. Solid
                ' top and bottom edges at Yit and Yjt run across the width, and each span-side
                ' face gets vertical joins from the support's depth to the span's depth. No break
                ' lines are drawn.
                Case 4

                    X_Start = Xo + XL_Node(i)
                    X_End = Xo + XR_Node(i)
                    X_Pick = Xo + X_Node(i)

                    Yit = Yo + Support_List(i).B_Section.D_Dy
                    Yjt = Yo + (Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H)

                    ' Example: support D_Dy 800 and B_H 800 give Yit = Yo + 800 and Yjt = Yo. A
                    ' span with D_Dy 800 and B_H 500 gives Yif = Yo + 800 and Yjf = Yo + 300. The
                    ' top join then has zero length, and the bottom join runs 300 from Yo up to Yo
                    ' + 300.
                    molDraw_ORG.Add_Line(X_Start, Yit, X_End, Yit, "LA.BT")
                    molDraw_ORG.Add_Line(X_Start, Yjt, X_End, Yjt, "LA.BT")

                    If i = 0 Then

                        ' An end support closes its outer side with a solid vertical between Yit
                        ' and Yjt, and only the side facing a span gets joins and slab marks.
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yjt, "LA.BT")
                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjt, X_End, Yjf, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")

                    ElseIf i = Span_Num Then

                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yjt, "LA.BT")
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_Start, Yjf, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                    Else
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        ' An inner support gets joins and slab marks on both faces, each matched
                        ' to its own adjoining span.
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_Start, Yjf, "LA.BT")
                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjt, X_End, Yjf, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")
                    End If

                    X_Dim_Min = Math.Min(X_Start, X_Pick)
                    X_Dim_Max = Math.Max(X_End, X_Pick)
                    If X_Pick <= X_Start Then
                        X_Dim = X_Start
                    ElseIf X_Pick >= X_End Then
                        X_Dim = X_End
                    Else
                        X_Dim = X_Pick
                    End If
                    molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)

                ' Type 5 draws the same outline as type 4 but branches only on i = 0. Every later
                ' support, inner ones included, is closed on the right and joined on the left to
                ' Span_List(i). A stirrup loop with a leader note may follow.
                Case 5

                    X_Start = Xo + XL_Node(i)
                    X_End = Xo + XR_Node(i)
                    X_Pick = Xo + X_Node(i)
                    Dim X_Bar_Ao_L, X_Bar_Ao_R As Decimal
                    Dim Support_Stirrup_Top As Decimal
                    Dim Support_Stirrup_Bot As Decimal

                    Yit = Yo + Support_List(i).B_Section.D_Dy
                    Yjt = Yo + (Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H)

                    molDraw_ORG.Add_Line(X_Start, Yit, X_End, Yit, "LA.BT")
                    molDraw_ORG.Add_Line(X_Start, Yjt, X_End, Yjt, "LA.BT")

                    If i = 0 Then
                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yjt, "LA.BT")
                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjt, X_End, Yjf, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.C_Cf + Span_List(i + 1).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_Fat, "LA.DUT")

                    Else
                        molDraw_ORG.Add_Line(X_End, Yit, X_End, Yjt, "LA.BT")

                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        molDraw_ORG.Add_Line(X_Start, Yit, X_Start, Yif, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjt, X_Start, Yjf, "LA.BT")

                        Y_Slab_Bot = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_Fat = Yif - (Span_List(i).C_Slab.A_Left.C_Cf + Span_List(i).C_Slab.A_Left.B_Hf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_Fat, "LA.DUT")

                    End If
                    ' The loop is offset outward by SYS_Bar_Ao1 from the faces and from the span
                    ' section last computed above: Span_List(1) when i = 0, otherwise
                    ' Span_List(i). It is not offset from the support's own Yit and Yjt.
                    X_Bar_Ao_L = X_Start - SYS_Bar_Ao1
                    X_Bar_Ao_R = X_End + SYS_Bar_Ao1

                    Support_Stirrup_Top = Yif + SYS_Bar_Ao1
                    Support_Stirrup_Bot = Yjf - SYS_Bar_Ao1
                    If Support_List(i).D_Has_Stirrup_Typical Then
                        ' Each corner is rounded with radius r = 0.8 * SYS_D_TextH_SM. Straight
                        ' edges stop r short of each corner, and each arc is centred r inside its
                        ' corner. The arcs take their own quarter: top-left 90 to 180, top-right 0
                        ' to 90, bottom-right 270 to 360 and bottom-left 180 to 270. The eight
                        ' pieces therefore join end to end.
                        molDraw_ORG.Add_Line(X_Bar_Ao_L, Support_Stirrup_Top - 0.8 * SYS_D_TextH_SM, X_Bar_Ao_L, Support_Stirrup_Bot + 0.8 * SYS_D_TextH_SM, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Bar_Ao_R, Support_Stirrup_Top - 0.8 * SYS_D_TextH_SM, X_Bar_Ao_R, Support_Stirrup_Bot + 0.8 * SYS_D_TextH_SM, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Bar_Ao_L + 0.8 * SYS_D_TextH_SM, Support_Stirrup_Top, X_Bar_Ao_R - 0.8 * SYS_D_TextH_SM, Support_Stirrup_Top, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Bar_Ao_L + 0.8 * SYS_D_TextH_SM, Support_Stirrup_Bot, X_Bar_Ao_R - 0.8 * SYS_D_TextH_SM, Support_Stirrup_Bot, "LA.DUT")

                        molDraw_ORG.Add_Arc(X_Bar_Ao_L + 0.8 * SYS_D_TextH_SM, Support_Stirrup_Top - 0.8 * SYS_D_TextH_SM, 0.8 * SYS_D_TextH_SM, 90, 180, "LA.DUT")
                        molDraw_ORG.Add_Arc(X_Bar_Ao_R - 0.8 * SYS_D_TextH_SM, Support_Stirrup_Top - 0.8 * SYS_D_TextH_SM, 0.8 * SYS_D_TextH_SM, 0, 90, "LA.DUT")

                        molDraw_ORG.Add_Arc(X_Bar_Ao_R - 0.8 * SYS_D_TextH_SM, Support_Stirrup_Bot + 0.8 * SYS_D_TextH_SM, 0.8 * SYS_D_TextH_SM, 270, 360, "LA.DUT")
                        molDraw_ORG.Add_Arc(X_Bar_Ao_L + 0.8 * SYS_D_TextH_SM, Support_Stirrup_Bot + 0.8 * SYS_D_TextH_SM, 0.8 * SYS_D_TextH_SM, 180, 270, "LA.DUT")
                        ' W_Factor_TL sets the rise of the leader's slanted part, which advances
                        ' half as far sideways. For example, SYS_D_TextH_SM 2.5 and SYS_Bar_Ao1 1
                        ' give a rise of 4 over 2, then a horizontal run of 12 * 2.5 = 30. If
                        ' SYS_Bar_Ao1 reaches 2 * SYS_D_TextH_SM, the rise becomes zero or
                        ' negative.
                        Dim W_Factor_TL = 2 * SYS_D_TextH_SM - SYS_Bar_Ao1

                        If i = 0 Then
                            ' At the first support the leader starts on the loop's top edge 3.2 *
                            ' SYS_D_TextH_SM right of X_Start and heads right. The note is
                            ' inserted 0.24 * SYS_D_TextH_SM past the bend and 0.32 *
                            ' SYS_D_TextH_SM above the horizontal, at width factor 0.65.
                            molDraw_ORG.Add_PLine2(X_Start + 3.2 * SYS_D_TextH_SM, Support_Stirrup_Top, X_Start + 3.2 * SYS_D_TextH_SM + 0.5 * W_Factor_TL, Support_Stirrup_Top + W_Factor_TL, X_Start + 3.2 * SYS_D_TextH_SM + 0.5 * W_Factor_TL + 12 * SYS_D_TextH_SM, Support_Stirrup_Top + W_Factor_TL, "LA.KHAC")
                            molDraw_ORG.Add_Text_L_SMText_With_WF(X_Start + 3.2 * SYS_D_TextH_SM + 0.5 * W_Factor_TL + 0.24 * SYS_D_TextH_SM, Support_Stirrup_Top + W_Factor_TL + 0.32 * SYS_D_TextH_SM, "XEM CHI TIẾT GIA CƯỜNG", 0.65)


                        Else
                            ' Other supports mirror the leader leftward from X_End. Here the
                            ' note's insertion point is the far left end of the horizontal, with
                            ' no 0.24 offset.
                            molDraw_ORG.Add_PLine2(X_End - 3.2 * SYS_D_TextH_SM, Support_Stirrup_Top, X_End - 3.2 * SYS_D_TextH_SM - 0.5 * W_Factor_TL, Support_Stirrup_Top + W_Factor_TL, X_End - 3.2 * SYS_D_TextH_SM - 0.5 * W_Factor_TL - 12 * SYS_D_TextH_SM, Support_Stirrup_Top + W_Factor_TL, "LA.KHAC")
                            molDraw_ORG.Add_Text_L_SMText_With_WF(X_End - 3.2 * SYS_D_TextH_SM - 0.5 * W_Factor_TL - 12 * SYS_D_TextH_SM, Support_Stirrup_Top + W_Factor_TL + 0.32 * SYS_D_TextH_SM, "XEM CHI TIẾT GIA CƯỜNG", 0.65)
                        End If
                    End If
                    ' These dimensions are drawn whether or not the stirrup flag is set.
                    X_Dim_Min = Math.Min(X_Start, X_Pick)
                    X_Dim_Max = Math.Max(X_End, X_Pick)
                    If X_Pick <= X_Start Then
                        X_Dim = X_Start
                    ElseIf X_Pick >= X_End Then
                        X_Dim = X_End
                    Else
                        X_Dim = X_Pick
                    End If
                    molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                ' This case draws a single line at the node, from beam top to beam bottom, with no
                ' break lines and no dimensions. For any i other than 0 the line goes at
                ' X_Node(i) and reads Span_List(i).
                Case 6

                    If i = 0 Then
                        ' For the first support the line sits at X_Node(0) and takes its depth
                        ' from Span_List(1). Type 6 leaves X_Start and X_Pick as the previous pass
                        ' set them, and nothing after the Select reads them.
                        X_End = Xo + X_Node(0)
                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Yjf, "LA.BT")
                    Else
                        X_End = Xo + X_Node(i)
                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Yjf, "LA.BT")
                    End If

                ' Type 7 draws a support that lies below the span level only. Its faces run down
                ' to Min_Y, a solid cap closes the top, and only the bottom break line is drawn.
                Case 7

                    X_Start = Xo + XL_Node(i)
                    X_End = Xo + XR_Node(i)
                    X_Pick = Xo + X_Node(i)

                    Dim Y_Slab_Bot_L, Y_Slab_Bot_L_Fat, Y_Slab_Bot_R, Y_Slab_Bot_R_Fat, Y_Slab_Bot_Max As Decimal

                    If i = 0 Then


                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)

                        ' At the first support the outer left face starts at span 1's top and the
                        ' right face starts only below span 1's bottom. The cap lies at span 1's
                        ' top.
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Min_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")

                        Y_Slab_Bot_R = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_R_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot_R, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_R_Fat, "LA.DUT")

                        molDraw_ORG.Add_Line(X_Start, Yif, X_End, Yif, "LA.BT")
                        molDraw_ORG.Add_BreakLineX(X_Start, X_End, Min_Y)

                    ElseIf i = Span_Num Then

                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)

                        ' The last support mirrors this: the right face runs from the span top and
                        ' the left face from the span bottom.
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Min_Y, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")

                        Y_Slab_Bot_L = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_L_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot_L, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_L_Fat, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yif, X_End, Yif, "LA.BT")
                        molDraw_ORG.Add_BreakLineX(X_Start, X_End, Min_Y)
                    Else


                        ' Y_Slab_Bot_Max is the higher of the two adjoining span tops, and it sets
                        ' the cap height. For example, Yo 0 with D_Dy 500 on the left and 700 on
                        ' the right puts the cap at 700. The left face then gets a 200 riser from
                        ' 500 to 700, and the right face a zero-length one.
                        Y_Slab_Bot_Max = Math.Max(Yo + Span_List(i).B_Section.D_Dy, Yo + Span_List(i + 1).B_Section.D_Dy)

                        Yif = Yo + Span_List(i).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot_Max, "LA.BT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Min_Y, "LA.BT")

                        Y_Slab_Bot_L = Yif - Span_List(i).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_L_Fat = Yif - (Span_List(i).C_Slab.A_Left.B_Hf + Span_List(i).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_Start, Yif, X_Start, Y_Slab_Bot_L, "LA.DUT")
                        molDraw_ORG.Add_Line(X_Start, Yjf, X_Start, Y_Slab_Bot_L_Fat, "LA.DUT")

                        Yif = Yo + Span_List(i + 1).B_Section.D_Dy
                        Yjf = Yo + (Span_List(i + 1).B_Section.D_Dy - Span_List(i + 1).B_Section.B_H)
                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot_Max, "LA.BT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Min_Y, "LA.BT")

                        Y_Slab_Bot_R = Yif - Span_List(i + 1).C_Slab.A_Left.C_Cf
                        Y_Slab_Bot_R_Fat = Yif - (Span_List(i + 1).C_Slab.A_Left.B_Hf + Span_List(i + 1).C_Slab.A_Left.C_Cf)

                        molDraw_ORG.Add_Line(X_End, Yif, X_End, Y_Slab_Bot_R, "LA.DUT")
                        molDraw_ORG.Add_Line(X_End, Yjf, X_End, Y_Slab_Bot_R_Fat, "LA.DUT")

                        molDraw_ORG.Add_Line(X_Start, Y_Slab_Bot_Max, X_End, Y_Slab_Bot_Max, "LA.BT")
                        molDraw_ORG.Add_BreakLineX(X_Start, X_End, Min_Y)

                    End If

                    X_Dim_Min = Math.Min(X_Start, X_Pick)
                    X_Dim_Max = Math.Max(X_End, X_Pick)
                    If X_Pick < X_Start Then
                        X_Dim = X_Start
                    ElseIf X_Pick > X_End Then
                        X_Dim = X_End
                    Else
                        X_Dim = X_Pick
                    End If
                    molDraw_ORG.Add_DimX(X_Dim_Min, X_Dim, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
                    molDraw_ORG.Add_DimX(X_Dim, X_Dim_Max, Min_Y - SYS_DB_H4, -SYS_D_DimFoot1)
            End Select

            ' Every support gets an axis bubble whatever its type, placed at its X_Node position
            ' rather than the clamped X_Dim. The bubble sits below the dimension line by 2 *
            ' SYS_D_DimFoot1 + SYS_D_TextH_MID + 0.64 * SYS_D_TextH_SM and uses the label data
            ' stored on the support.
            A_Axis_Info = Support_List(i).C_Axis_Label
            molDraw_ORG.Add_Axis_Bubble(Xo + X_Node(i), Min_Y - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - SYS_D_TextH_MID - 0.64 * SYS_D_TextH_SM, A_Axis_Info, False)
        Next i
    End Sub
#End Region

End Module
