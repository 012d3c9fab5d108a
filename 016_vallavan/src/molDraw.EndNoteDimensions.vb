' Places the annotation for the beam drawing's right end and top and bottom rows: bar labels at
' the last node, the top dimension chain, stirrup zone dimensions, the level mark with depth
' dimensions, and section label positions. Every routine reads shared state from molSYS_VAR (span
' count, bar, support, stirrup and section lists) and the node coordinate arrays XR_Node, XL_Node,
' X_Node and X_ClearSpan, and most add the drawing origin Xo, Yo. Geometry is emitted through
' Add_Bar_Label_by_2_Point, Add_Line, Add_DimX, Add_DimY and Add_CosCD. Section_Collected differs:
' it stores serials from Get_Section_Serial into Section_Label_List instead of calling those
' helpers.
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Partial Module molDraw
    ' 1. PHẦN DRAW ENODE TOP
    Public Sub Draw_End_Steel_Note_ENode_Top(ByVal Xo, ByVal Yo)
        ' Xa is the right end of every label drawn here: right face of the last node, pushed two
        ' small text heights further when the support type is 3, then extended by MD_N.
        Dim Xa As Decimal
        Select Case molSYS_VAR.Support_List(molSYS_VAR.Span_Num).A_Type
            Case 3
                Xa = Xo + XR_Node(molSYS_VAR.Span_Num) + 2 * molSYS_VAR.SYS_D_TextH_SM
            Case Else
                Xa = Xo + XR_Node(molSYS_VAR.Span_Num)
        End Select
        Xa = Xa + MD_N
        Dim Fi_Node As Integer, Sl_Node As Integer, Av_Node As Integer
        Dim Yb As Decimal, Xb As Decimal
        ' Takes the first main top bar whose end node is the last span; its anchor is the end of
        ' its shape, moved 1.5 text heights left unless the shape is type 1 or type 2 with J_L2 =
        ' 0. If no bar matches, the label values and Xb, Yb stay at zero.
        For i = 1 To molSYS_VAR.Bar_Main_Top_Num
            With molSYS_VAR.Bar_Main_Top_List(i)
                If .E_ENode = molSYS_VAR.Span_Num Then
                    Fi_Node = .A_Label : Sl_Node = .B_Fi : Av_Node = .C_Quantity
                    If .F_Shape.A_Type = 1 Then
                        Xb = Xo + .F_Shape.C_X2 : Yb = Yo + .F_Shape.D_Y1
                    ElseIf .F_Shape.A_Type = 2 And .F_Shape.J_L2 = 0 Then
                        Xb = Xo + .F_Shape.C_X2 : Yb = Yo + .F_Shape.D_Y1
                    Else
                        Xb = Xo + .F_Shape.C_X2 - 1.5 * molSYS_VAR.SYS_D_TextH_SM : Yb = Yo + .F_Shape.D_Y1
                    End If
                    Exit For
                End If
            End With
        Next i

        Dim Fi_Node_Add As Integer, Sl_Node_Add As Integer, Av_Node_Add As Integer
        Dim Co_Add As Boolean = False

        ' A first-layer additional top bar ending at the same node switches to the two-part label,
        ' so both bars share one leader.
        For i = 1 To molSYS_VAR.Bar_Add_Top_Num
            With molSYS_VAR.Bar_Add_Top_List(i)
                If .G_ENode = molSYS_VAR.Span_Num Then
                    If .D_Loc = 1 Then  ' Lớp cốt thép thứ nhất 
                        Fi_Node_Add = .A_Label : Sl_Node_Add = .B_Fi : Av_Node_Add = .C_Quantity
                        Co_Add = True
                        Exit For
                    End If
                End If
            End With
        Next i


        ' The leader starts 0.72 text heights right and 1.44 above the anchor; with a text height
        ' of 2.5 that is (Xb + 1.8, Yb + 3.6), and Add_Line joins it back down to (Xb, Yb).
        If Co_Add = False Then
            Add_Bar_Label_by_2_Point(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Xa, Yb + 1.44 * molSYS_VAR.SYS_D_TextH_SM _
             , Fi_Node, Sl_Node, Av_Node, False)
            Add_Line(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Yb + 1.44 * molSYS_VAR.SYS_D_TextH_SM, Xb, Yb, LA_KHAC())
        Else
            Add_Bar_Label_by_2_Point_2(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Xa, Yb + 1.44 * molSYS_VAR.SYS_D_TextH_SM _
                , Fi_Node, Sl_Node, Av_Node, Fi_Node_Add, Sl_Node_Add, Av_Node_Add, False)
            Add_Line(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Yb + 1.44 * molSYS_VAR.SYS_D_TextH_SM, Xb, Yb, LA_KHAC())
        End If

        ' The flag is reused to mark whether a second-layer bar exists.
        Co_Add = False

        ' The second-layer bar overwrites Fi_Node, Xb and Yb; the first label is already drawn, so
        ' nothing is lost, and its label goes 1.44 text heights below the anchor instead of above.
        For i = 1 To molSYS_VAR.Bar_Add_Top_Num
            With molSYS_VAR.Bar_Add_Top_List(i)
                If .G_ENode = molSYS_VAR.Span_Num Then
                    If .D_Loc = 2 Then  ' Lớp cốt thép thứ hai 
                        Fi_Node = .A_Label : Sl_Node = .B_Fi : Av_Node = .C_Quantity
                        If .I_Shape.A_Type = 1 Then
                            Xb = Xo + .I_Shape.C_X2 : Yb = Yo + .I_Shape.D_Y1
                        ElseIf .I_Shape.A_Type = 2 And .I_Shape.J_L2 = 0 Then
                            Xb = Xo + .I_Shape.C_X2 : Yb = Yo + .I_Shape.D_Y1
                        Else
                            Xb = Xo + .I_Shape.C_X2 - 1.5 * molSYS_VAR.SYS_D_TextH_SM : Yb = Yo + .I_Shape.D_Y1
                        End If
                        Co_Add = True
                        Exit For
                    End If
                End If
            End With
        Next i
        If Co_Add = True Then
            Add_Bar_Label_by_2_Point(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Xa, Yb - 1.44 * molSYS_VAR.SYS_D_TextH_SM _
              , Fi_Node, Sl_Node, Av_Node, False)
            Add_Line(Xb + 0.72 * molSYS_VAR.SYS_D_TextH_SM, Yb - 1.44 * molSYS_VAR.SYS_D_TextH_SM, Xb, Yb, LA_KHAC())
        End If
    End Sub
    ' 3. PHẦN GHI KÍCH THƯỚC ĐỈNH DRAW DIM TOP
    Public Sub Draw_Top_Dim(ByVal Xo, ByVal Yo)
        ' For each span, Sec_List gathers x positions starting at index 1: both node centres,
        ' additional-bar ends at the span's nodes, typical-bar offsets and sub-points. It holds at
        ' most 20 points, so a twenty-first raises an index exception.
        For i = 1 To molSYS_VAR.Span_Num
            Dim Sec_List(0 To 20) As Decimal
            Dim n As Integer
            Dim X1 As Decimal = Xo + XR_Node(i - 1)
            Dim X2 As Decimal = Xo + XL_Node(i)
            Dim X11 As Decimal = Xo + X_Node(i - 1)
            Dim X22 As Decimal = Xo + X_Node(i)
            n = 2
            Sec_List(1) = X11
            Sec_List(2) = X22
            For j = 1 To molSYS_VAR.Bar_Add_Top_Num
                ' A bar ending at the span's left node (type 1) adds its end C_X2; when the span's
                ' typical bar status holds and the bar is on layer 1, a point
                ' SYS_Bar_Typical_Top_Len to its left is added too.
                Dim Co1 As Boolean = (molSYS_VAR.Bar_Add_Top_List(j).G_ENode = i - 1 And molSYS_VAR.Bar_Add_Top_List(j).H_EType = 1)
                If Co1 Then
                    n += 1
                    Sec_List(n) = Xo + molSYS_VAR.Bar_Add_Top_List(j).I_Shape.C_X2
                    Dim Co11 As Boolean = (molSYS_VAR.Bar_Typical_Top_List(i).B_Status And molSYS_VAR.Bar_Add_Top_List(j).D_Loc = 1)
                    If Co11 Then
                        n += 1
                        Sec_List(n) = Xo + molSYS_VAR.Bar_Add_Top_List(j).I_Shape.C_X2 - molSYS_VAR.SYS_Bar_Typical_Top_Len
                    End If
                End If

                ' Mirror case for a bar starting at the span's right node: its start B_X1 and,
                ' under the same condition, a point one typical length to its right.
                Dim Co2 As Boolean = (molSYS_VAR.Bar_Add_Top_List(j).E_SNode = i And molSYS_VAR.Bar_Add_Top_List(j).F_SType = 1)
                If Co2 Then
                    n += 1
                    Sec_List(n) = Xo + molSYS_VAR.Bar_Add_Top_List(j).I_Shape.B_X1
                    Dim Co22 As Boolean = (molSYS_VAR.Bar_Typical_Top_List(i).B_Status And molSYS_VAR.Bar_Add_Top_List(j).D_Loc = 1)
                    If Co22 Then
                        n += 1
                        Sec_List(n) = Xo + molSYS_VAR.Bar_Add_Top_List(j).I_Shape.B_X1 + molSYS_VAR.SYS_Bar_Typical_Top_Len
                    End If
                End If
            Next

            ' Sub-points are stored relative to the left node centre, so X_Node(i - 1) is added
            ' back.
            For j = 1 To molSYS_VAR.Span_List(i).D_SubPoint_Num
                n += 1
                Sec_List(n) = Xo + X_Node(i - 1) + molSYS_VAR.SubPoint_List(i, j).B_X
            Next

            ' Exchange sort, ascending over indices 1 to n. For example {100, 600, 450, 300}
            ' becomes {100, 300, 450, 600}, giving dimensions of 200, 150 and 150; equal points
            ' stay adjacent and yield a zero-length dimension.
            For j = 1 To n - 1
                For k = j + 1 To n
                    If Sec_List(j) > Sec_List(k) Then
                        Trao_Doi_Gia_Tri(Sec_List(j), Sec_List(k))
                    End If
                Next
            Next

            For j = 1 To n - 1
                ' All segments of the chain sit on one line, SYS_DB_H1 above Max_Y.
                Add_DimX(Sec_List(j), Sec_List(j + 1), Max_Y + molSYS_VAR.SYS_DB_H1, molSYS_VAR.SYS_D_DimFoot2)
            Next
        Next i
    End Sub
    Public Sub Draw_Stirrup_Dim(ByVal Xo, ByVal Yo)
        ' Nothing is drawn when bottom additional-bar dimensioning is on and at least one bottom
        ' additional bar exists.
        If molSYS_VAR.SYS_Dim_Add_Bottom = True AndAlso molSYS_VAR.Bar_Add_Bottom_Num > 0 Then Exit Sub
        Dim Dim_Y = Min_Y - (molSYS_VAR.SYS_DB_H4)
        For i = 1 To molSYS_VAR.Span_Num
            Dim Fi_Node As Integer, Kind_Node As Integer, Space_Type As Integer
            Dim Leg_Num As Integer, Space As Integer
            Dim Xle, Xre, X0, X1, X2, X3
            Dim Xstart As Integer
            Fi_Node = molSYS_VAR.Stirrup_List(i).B_Fi
            Space_Type = molSYS_VAR.Stirrup_List(i).C_Distr_Type
            Leg_Num = molSYS_VAR.Stirrup_List(i).D_A1
            Space = molSYS_VAR.Stirrup_List(i).E_A2
            Xle = Xo + XR_Node(i - 1)
            Xre = Xo + XL_Node(i)
            ' End zone length: clear span minus 100, divided by 4, rounded to a multiple of
            ' Leg_Num, plus 50. For a clear span of 4100 and Leg_Num 2, 4000 / 4 / 2 = 500, times
            ' 2 is 1000, so Xstart = 1050.
            Xstart = 50 + Math.Round((X_ClearSpan(i) - 100) / 4 / Leg_Num) * Leg_Num
            X1 = Xle + Xstart
            X2 = Xre - Xstart
            ' Distribution type 1 gets one dimension across the clear span; any other type gets
            ' the two end zones and the middle between them.
            If molSYS_VAR.Stirrup_List(i).C_Distr_Type = 1 Then
                Add_DimX(Xle, Xre, Dim_Y, -molSYS_VAR.SYS_D_DimFoot1)
            Else
                Add_DimX(Xle, X1, Dim_Y, -molSYS_VAR.SYS_D_DimFoot1)
                Add_DimX(X1, X2, Dim_Y, -molSYS_VAR.SYS_D_DimFoot1)
                Add_DimX(X2, Xre, Dim_Y, -molSYS_VAR.SYS_D_DimFoot1)
            End If
        Next i

    End Sub
    Public Sub Draw_CosCD(ByVal Xo As Decimal, ByVal Yo As Decimal)
        ' Xc lies 6.4 text heights right of the last node, plus two more when that support is the
        ' wall type, clear of the end labels.
        Dim Xc As Decimal = Xo + XR_Node(molSYS_VAR.Span_Num)
        If (molSYS_VAR.Support_List(molSYS_VAR.Span_Num).A_Type = molSYS_VAR.SYS_ID_SUPPORT_TYPE_03_WALL2) Then Xc = Xc + (2 * molSYS_VAR.SYS_D_TextH_SM)
        Xc = Xc + 6.4 * molSYS_VAR.SYS_D_TextH_SM

        ' The level mark sits slightly right of the dimension line, at Yo, showing
        ' General_Info.D_EL.
        Add_CosCD(Xc + 0.48 * molSYS_VAR.SYS_D_TextH_SM + molSYS_VAR.SYS_D_DimFoot2, Yo, molSYS_VAR.General_Info.D_EL)
        Dim Ytop = Yo + molSYS_VAR.Span_List(molSYS_VAR.Span_Num).B_Section.D_Dy
        Dim Yb = Ytop - molSYS_VAR.Span_List(molSYS_VAR.Span_Num).B_Section.B_H

        ' When the section top is level with Yo, one dimension covers the depth. Otherwise two
        ' dimensions share Xc: one from Yo to a face, and the depth from top to bottom.
        If Ytop = Yo Then Add_DimY(Xc, Ytop, Yb, molSYS_VAR.SYS_D_DimFoot2) : Exit Sub
        ' For example, D_Dy = -100 and B_H = 500 give Ytop = Yo - 100 and Yb = Yo - 600, so the
        ' dimensions read 600 from Yo and 500 for the depth.
        If Ytop < Yo Then
            Add_DimY(Xc, Yo, Yb, molSYS_VAR.SYS_D_DimFoot2)
            Add_DimY(Xc, Ytop, Yb, molSYS_VAR.SYS_D_DimFoot2)
        Else
            Add_DimY(Xc, Yo, Ytop, molSYS_VAR.SYS_D_DimFoot2)
            Add_DimY(Xc, Ytop, Yb, molSYS_VAR.SYS_D_DimFoot2)
        End If
    End Sub

    Public Sub Section_Collected(ByVal Xo As Double, ByVal Yo As Double)

        ' The section count is reset before the spans are processed.
        molSYS_VAR.Section_Num = 0
        For i = 1 To molSYS_VAR.Span_Num
            Dim X1 As Decimal, X2 As Decimal, X3 As Decimal
            ' Positions here omit Xo. Spans of length 1500 or more get three labels: one ninth of
            ' the clear span in from each face, and the midpoint moved left five text heights.
            ' Shorter spans set only B_MNode. With XR_Node(i - 1) = 300 and a clear span of 4500,
            ' X1 = 800 and X3 = XL_Node(i) - 500.
            If molSYS_VAR.Span_List(i).A_Lenght >= 1500 Then
                X1 = XR_Node(i - 1) + X_ClearSpan(i) / 9
                Dim Se As Integer
                Get_Section_Serial(X1, Se)
                molSYS_VAR.Section_Label_List(i).A_SNode = Se
                X2 = XR_Node(i - 1) + X_ClearSpan(i) / 2
                X2 = X2 - 5 * molSYS_VAR.SYS_D_TextH_SM
                Get_Section_Serial(X2, Se)
                molSYS_VAR.Section_Label_List(i).B_MNode = Se
                X3 = XL_Node(i) - X_ClearSpan(i) / 9
                Get_Section_Serial(X3, Se)
                molSYS_VAR.Section_Label_List(i).C_ENode = Se
            Else
                X2 = XR_Node(i - 1) + X_ClearSpan(i) / 2
                Dim Se As Integer
                Get_Section_Serial(X2, Se)
                molSYS_VAR.Section_Label_List(i).B_MNode = Se
            End If
        Next
    End Sub
End Module
