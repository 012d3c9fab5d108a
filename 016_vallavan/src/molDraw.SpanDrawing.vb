' Draws a multi-span beam in elevation into the drawing and builds one 3D box per span. Draw_Span
' walks spans 1 to Span_Num. For each span it takes the top and bottom edges from Yo and the
' section's D_Dy and B_H, and the ends from the node arrays. It then draws the edges in segments
' around crossing sections, plus slab lines, axis lines and bar marks. Draw_Norlazo_Dam chains
' spans left to right, each box starting where the previous one ended. Both read shared module
' state (Span_List, SubPoint_List, X_Node, XL_Node, XR_Node, SYS_ settings, layer names), which
' must be filled before either is called.
Imports System.Collections
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Microsoft.VisualBasic
Imports System.Math

Partial Module molDraw


    ''' <summary>
    ''' Every x is offset by Xo and every y by Yo. EL is written only with the top-edge lines.
    ''' Example: Xo=0, XR_Node(0)=200, XL_Node(1)=5800 gives a span drawn from 200 to 5800.
    ''' </summary>
    Public Sub Draw_Span(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal EL As Decimal)
        Dim Span_Count As Integer
        Dim i As Integer

        Dim Xr As Decimal
        Dim Xl As Decimal

        Dim Yt As Decimal
        Dim Yd As Decimal

        Dim XLop As Decimal
        Dim XRop As Decimal

        Dim Yt_T_San As Decimal
        Dim YH_Canh_San As Decimal
        Dim Yd_Canh_San As Decimal

        For Span_Count = 1 To Span_Num
            Yt = Yo + Span_List(Span_Count).B_Section.D_Dy
            Yd = Yo + (Span_List(Span_Count).B_Section.D_Dy - Span_List(Span_Count).B_Section.B_H)

            ' Xr holds the span's left end, the right face of the previous node. Xl holds its
            ' right end, the left face of this node. Further down, Xr is reused as a moving
            ' cursor.
            Xr = Xo + XR_Node(Span_Count - 1)
            Xl = Xo + XL_Node(Span_Count)

            ' Stores the rounded clear length and depth as "length^depth" under the value LxH<n>,
            ' e.g. "5600^500". The value idam is overwritten on each pass, so it ends holding
            ' Span_Num.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & Span_Count, Math.Round(Xl - Xr, 0) & "^" & Math.Round(-Yd + Yt, 0))
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "idam", Span_Count)

            ' P_List holds x pairs: the start, then the left and right faces of each type-2
            ' section, then the end. The loop below joins (Xr,XLop1), (XRop1,XLop2) … (XRopN,Xl),
            ' leaving a gap wherever a type-2 section crosses the top edge. The count is always
            ' even, but gaps are correct only if sub-points are ordered by B_X.
            Dim P_List As New ArrayList
            P_List.Add(Xr)
            For i = 1 To Span_List(Span_Count).D_SubPoint_Num
                If SubPoint_List(Span_Count, i).A_Type = 2 Then
                    ' A section's left face is the previous node position plus B_X minus C_Dx; its
                    ' right face adds the width A_B. Example: X_Node=0, B_X=3000, C_Dx=150,
                    ' A_B=300 gives faces at 2850 and 3150.
                    XLop = Xo + (X_Node(Span_Count - 1) + SubPoint_List(Span_Count, i).B_X - SubPoint_List(Span_Count, i).C_Section.C_Dx)
                    XRop = XLop + SubPoint_List(Span_Count, i).C_Section.A_B
                    P_List.Add(XLop)
                    P_List.Add(XRop)
                End If
            Next
            P_List.Add(Xl)

            For i = 0 To P_List.Count - 1 Step 2
                ' Top-edge segments carry EL plus D_Dy/1000 as extra data.
                Add_Line_With_XData_Real(P_List(i), Yt, P_List(i + 1), Yt, LA_BT, EL + Span_List(Span_Count).B_Section.D_Dy / 1000)
            Next

            P_List.Clear()
            P_List.Add(Xr)
            For i = 1 To Span_List(Span_Count).D_SubPoint_Num
                ' The bottom edge gets a gap only under sections that reach below the beam bottom.
                ' Example: Yt=0, Yd=-500, section B_H=600 gives -600 < -500, so there is a gap. A
                ' section of depth 500 or less leaves the edge whole.
                If Yd > Yt - SubPoint_List(Span_Count, i).C_Section.B_H Then
                    XLop = Xo + (X_Node(Span_Count - 1) + SubPoint_List(Span_Count, i).B_X - SubPoint_List(Span_Count, i).C_Section.C_Dx)
                    XRop = XLop + SubPoint_List(Span_Count, i).C_Section.A_B
                    P_List.Add(XLop)
                    P_List.Add(XRop)
                End If
            Next
            P_List.Add(Xl)

            For i = 0 To P_List.Count - 1 Step 2
                ' Bottom-edge segments are tagged with the span number and the key 32.
                Add_Line_With_XData_And_Key(P_List(i), Yd, P_List(i + 1), Yd, LA_BT, Span_Count, 32)
            Next

            ' Draws slab lines only when the left slab is enabled. This loop runs over every
            ' sub-point, not just type 2. Each pass draws from the cursor Xr to the section's left
            ' face, then moves Xr to its right face. The final line after the loop therefore runs
            ' from the last section to Xl.
            If Span_List(Span_Count).C_Slab.A_Left.A_Enable = True Then
                For i = 1 To Span_List(Span_Count).D_SubPoint_Num
                    XLop = Xo + (X_Node(Span_Count - 1) + SubPoint_List(Span_Count, i).B_X - SubPoint_List(Span_Count, i).C_Section.C_Dx)
                    XRop = XLop + SubPoint_List(Span_Count, i).C_Section.A_B

                    ' Yt_T_San is the slab top (C_Cf below the beam top). YH_Canh_San is the slab
                    ' underside. Yd_Canh_San is the bottom of the current sub-point's section.
                    Yt_T_San = Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf
                    YH_Canh_San = Yt - (Span_List(Span_Count).C_Slab.A_Left.C_Cf + Span_List(Span_Count).C_Slab.A_Left.B_Hf)
                    Yd_Canh_San = Yt - SubPoint_List(Span_Count, i).C_Section.B_H

                    ' With C_Cf = 0 the slab top is flush with the beam top, so only the slab
                    ' underside is drawn. Section faces run from the underside down to the higher
                    ' of section bottom and beam bottom. Any part below the beam bottom goes on
                    ' LA_BT.
                    If Span_List(Span_Count).C_Slab.A_Left.C_Cf = 0 Then
                        Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.B_Hf, XLop, Yt - Span_List(Span_Count).C_Slab.A_Left.B_Hf, LA_DUT)
                        Add_Line(XLop, YH_Canh_San, XLop, Max(Yd_Canh_San, Yd), LA_DUT)
                        Add_Line(XRop, YH_Canh_San, XRop, Max(Yd_Canh_San, Yd), LA_DUT)
                        If Yd_Canh_San < Yd Then
                            Add_Line(XLop, Yd_Canh_San, XLop, Yd, LA_BT)
                            Add_Line(XRop, Yd_Canh_San, XRop, Yd, LA_BT)
                        End If
                    Else
                        ' When the slab underside lands exactly on the beam bottom, only the slab
                        ' top line is drawn, with face stubs above it.
                        If Yt - (Span_List(Span_Count).C_Slab.A_Left.B_Hf + Span_List(Span_Count).C_Slab.A_Left.C_Cf) = Yd Then
                            Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, XLop, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, LA_DUT)
                            Add_Line(XLop, Yt, XLop, Yt_T_San, LA_DUT)
                            Add_Line(XRop, Yt, XRop, Yt_T_San, LA_DUT)
                        Else
                            Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, XLop, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, LA_DUT)
                            Add_Line(Xr, Yt - (Span_List(Span_Count).C_Slab.A_Left.C_Cf + Span_List(Span_Count).C_Slab.A_Left.B_Hf), XLop, Yt - (Span_List(Span_Count).C_Slab.A_Left.C_Cf + Span_List(Span_Count).C_Slab.A_Left.B_Hf), LA_DUT)

                            Add_Line(XLop, Yt, XLop, Yt_T_San, LA_DUT)
                            Add_Line(XRop, Yt, XRop, Yt_T_San, LA_DUT)

                            Add_Line(XLop, YH_Canh_San, XLop, Max(Yd_Canh_San, Yd), LA_DUT)
                            Add_Line(XRop, YH_Canh_San, XRop, Max(Yd_Canh_San, Yd), LA_DUT)
                            If Yd_Canh_San < Yd Then
                                Add_Line(XLop, Yd_Canh_San, XLop, Yd, LA_BT)
                                Add_Line(XRop, Yd_Canh_San, XRop, Yd, LA_BT)
                            End If
                        End If
                    End If

                    ' The section's bottom line goes on LA_DUT while it lies inside the beam, and
                    ' on LA_BT once it is at or below the beam bottom.
                    If Yd_Canh_San > Yd Then Add_Line(XLop, Yd_Canh_San, XRop, Yd_Canh_San, LA_DUT)
                    If Yd_Canh_San <= Yd Then Add_Line(XLop, Yd_Canh_San, XRop, Yd_Canh_San, LA_BT)

                    Xr = XRop
                Next

                If Span_List(Span_Count).C_Slab.A_Left.C_Cf = 0 Then
                    Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.B_Hf, Xl, Yt - Span_List(Span_Count).C_Slab.A_Left.B_Hf, LA_DUT)
                Else
                    If Yt - (Span_List(Span_Count).C_Slab.A_Left.B_Hf + Span_List(Span_Count).C_Slab.A_Left.C_Cf) = Yd Then
                        Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, Xl, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, LA_DUT)
                    Else
                        Add_Line(Xr, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, Xl, Yt - Span_List(Span_Count).C_Slab.A_Left.C_Cf, LA_DUT)
                        Add_Line(Xr, Yt - (Span_List(Span_Count).C_Slab.A_Left.C_Cf + Span_List(Span_Count).C_Slab.A_Left.B_Hf), Xl, _
                                 Yt - (Span_List(Span_Count).C_Slab.A_Left.C_Cf + Span_List(Span_Count).C_Slab.A_Left.B_Hf), LA_DUT)
                    End If
                End If
            End If



            ' Each sub-point gets an axis line on LA_TRUC at its B_X. It runs from Max_Y +
            ' SYS_DB_H1 down to 2*SYS_Bar_Ao1 below the beam bottom.
            For Point_Count As Integer = 1 To Span_List(Span_Count).D_SubPoint_Num
                With SubPoint_List(Span_Count, Point_Count)
                    Xr = Xo + (X_Node(Span_Count - 1) + SubPoint_List(Span_Count, Point_Count).B_X)
                    Add_Line(Xr, Max_Y + SYS_DB_H1, Xr, Yd - 2 * SYS_Bar_Ao1, LA_TRUC)
                    If (.D_Has_Typical And .E_Typical_Type = 1) Or .A_Type = 2 Then
                        ' The cot bounds are the section faces pushed outward by SYS_Bar_Ao1, and
                        ' the beam top and bottom pushed outward by the same amount.
                        Dim XL_Cot As Decimal = Xr - .C_Section.C_Dx - SYS_Bar_Ao1
                        Dim XR_Cot As Decimal = Xr - (.C_Section.C_Dx - .C_Section.A_B) + SYS_Bar_Ao1
                        Dim YT_Cot As Decimal = Yo + Span_List(Span_Count).B_Section.D_Dy + SYS_Bar_Ao1
                        Dim YD_Cot As Decimal = Yo + (Span_List(Span_Count).B_Section.D_Dy - Span_List(Span_Count).B_Section.B_H) - SYS_Bar_Ao1

                        Dim p As New ArrayList
                        p.Add(New Point2d(Xr - SYS_Bar_Ao1, YD_Cot))
                        p.Add(New Point2d(Xr - SYS_Bar_Ao1 - 0.5 * (SYS_DB_H6 - SYS_Bar_Ao1), YD_Cot - SYS_DB_H6 + SYS_Bar_Ao1))
                        p.Add(New Point2d(Xr - SYS_Bar_Ao1 - 0.5 * (SYS_DB_H6 - SYS_Bar_Ao1) - 12 * SYS_D_TextH_SM, YD_Cot - SYS_DB_H6 + SYS_Bar_Ao1))
                        Dim STR As String
                        STR = "XEM CHI TIẾT GIA CƯỜNG"
                        If SubPoint_List(Span_Count, Point_Count).A_Type = 2 Then STR = "THÉP CHỜ CỘT, XEM KC-"

                        If SubPoint_List(Span_Count, Point_Count).A_Type = 2 Then
                            Add_Line(XL_Cot + 30, Yt, XL_Cot + 30, Yt + SYS_DB_H2, LA_BT)
                            Add_Line(XR_Cot - 30, Yt, XR_Cot - 30, Yt + SYS_DB_H2, LA_BT)
                            Add_BreakLineX(XL_Cot + 30, XR_Cot - 30, Yt + SYS_DB_H2)
                        End If

                        If (.D_Has_Typical And .E_Typical_Type = 1) Then
                            Dim Y As Decimal = (Yt + Yd) / 2
                            Dim X_Line_H As Decimal = Xo + XR_Node(Span_Count - 1)
                            ' Bars are spaced 50 apart. F_Bar_Num bars go rightward from XR_Cot,
                            ' dropped past Xl. F_Bar_Num-1 bars go leftward from XL_Cot-50,
                            ' dropped before the span start. Example: F_Bar_Num=3 gives XR_Cot,
                            ' +50, +100 and XL_Cot-50, -100. Each bar runs inside the cover, with
                            ' a stick at mid-depth.
                            For i5 As Integer = 1 To .F_Bar_Num
                                Dim XS As Decimal = XR_Cot + (i5 - 1) * 50
                                If XS <= Xl Then
                                    Add_Line(XS, Yt - SYS_Bar_Ao1, XS, Yd + SYS_Bar_Ao1, LA_TD)
                                    Add_Stick(XS, Y)
                                End If

                                If i5 <= .F_Bar_Num - 1 Then
                                    Dim XES As Decimal = XL_Cot - i5 * 50
                                    If XES >= X_Line_H Then
                                        Add_Line(XES, Yt - SYS_Bar_Ao1, XES, Yd + SYS_Bar_Ao1, LA_TD)
                                        Add_Stick(XES, Y)
                                    End If
                                End If

                            Next
                        End If

                    End If
                End With
            Next
        Next
    End Sub


    ''' <summary>
    ''' Chooses the start face at node 0 by depth: XL_Node(0) when there is one span or span 0 is
    ''' shallower than span 1, otherwise XR_Node(0). This reads Span_List(0), so that entry must
    ''' exist.
    ''' </summary>
    Public Sub Draw_Norlazo_Dam(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Xl As Decimal
        If Span_Num = 1 Then
            Xl = Xo + XL_Node(0)
        Else
            If Span_List(0).B_Section.B_H < Span_List(1).B_Section.B_H Then
                Xl = Xo + XL_Node(0)
            Else
                Xl = Xo + XR_Node(0)
            End If
        End If

        For Span_Count As Integer = 1 To Span_Num
            Dim C_Dam As Decimal = Span_List(Span_Count).B_Section.A_B
            Dim Span_H As Decimal = Span_List(Span_Count).B_Section.B_H
            Dim Xr As Decimal
            ' At node Span_Count, as at node 0 above, the deeper of the two spans takes the support:
            ' a span deeper than the next one ends at XR_Node, any other at XL_Node. The last span
            ' ends at XR_Node.
            If Span_Count = Span_Num Then
                Xr = Xo + XR_Node(Span_Count)
            ElseIf Span_H > Span_List(Span_Count + 1).B_Section.B_H Then
                Xr = Xo + XR_Node(Span_Count)
            Else
                Xr = Xo + XL_Node(Span_Count)
            End If
            Dim Yt As Decimal = Yo + Span_List(Span_Count).B_Section.D_Dy
            Dim Yd As Decimal = Yo + (Span_List(Span_Count).B_Section.D_Dy - Span_List(Span_Count).B_Section.B_H)
            ' Box length is the chained span length, width is the section's A_B, and the base sits
            ' at the beam bottom Yd.
            Dim C_Dai As Decimal = Xr - Xl
            Dim C_Cao As Decimal
            ' With SYS_TK_Tru_BT_San set, the slab thickness is removed from the box height, so
            ' the box stops at the slab underside. Example: depth 500 with B_Hf=120 gives 380.
            If SYS_TK_Tru_BT_San Then
                C_Cao = Yt - Yd - Span_List(Span_Count).C_Slab.A_Left.B_Hf
                cmd_Khoi3D.HinhHopChuNhat(CDbl(Xl), CDbl(Yd), "", LA_DUT, CDbl(C_Dam), CDbl(C_Dai), CDbl(C_Cao), "MD", mdl_khoi3Ds.Khoi3dDam, 1, General_Info.C_Quantity, General_Info.A_Label.Trim(), General_Info.C_Quantity)
            Else
                C_Cao = Yt - Yd
                cmd_Khoi3D.HinhHopChuNhat(CDbl(Xl), CDbl(Yd), "", LA_DUT, CDbl(C_Dam), CDbl(C_Dai), CDbl(C_Cao), "MD", mdl_khoi3Ds.Khoi3dDam, 1, General_Info.C_Quantity, General_Info.A_Label.Trim(), General_Info.C_Quantity)
            End If


            ' The next span starts at this span's end face, so adjacent boxes meet without gap or
            ' overlap.
            Xl = Xr

        Next
    End Sub

End Module
