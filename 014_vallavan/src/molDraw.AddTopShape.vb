' Computes the drawing geometry of every additional top bar in Bar_Add_Top_List and writes it into
' each record's I_Shape: start and end X, bar level, hook levels and hook lengths. The layer
' (D_Loc 1 to 3) sets the bar's level Y and how far its ends and bends sit from the support faces.
' Each end does one of three things. It runs into the neighbouring span by a fraction of the clear
' span, it copies a matching main top bar's end (layer 1 only), or it anchors into the support
' straight or with a downward hook. Node faces, clear spans, support types and settings come from
' molSYS_VAR and from XL_Node, XR_Node, X_ClearSpan and Round_50.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.Colors

Partial Module molDraw
    ''' <summary>
    ''' Walks Bar_Add_Top_List from 1 to Bar_Add_Top_Num, so the list is 1-based and a count of zero
    ''' does nothing. I_Shape.A_Type counts the shape. Most start branches set it to 1 (straight) or
    ''' 2 (start hook), and each end hook adds 1, so 3 means hooked at both ends. A 2 with only J_L2
    ''' filled is an end-only hook, which is why main bars are tested with I_L1 &gt; 0 as well as
    ''' type 2. X1/X2/Y values use cover SYS_Bar_Ao1; Xt1/Xt2 and hook lengths L1/L2 use SYS_Bar_Ao.
    ''' </summary>
    Public Sub Bar_Add_Top_Shaped()
        Dim i As Integer
        For i = 1 To molSYS_VAR.Bar_Add_Top_Num
            Dim Info = molSYS_VAR.Bar_Add_Top_List(i)
            Dim Fi = Info.B_Fi, Quantity = Info.C_Quantity
            ' SNode and ENode are node indices. The branches below read Span_List(n) as the span
            ' left of node n and Span_List(n + 1) as the span right of it, and XL_Node/XR_Node as
            ' the node's left and right faces.
            Dim SNode = Info.E_SNode, ENode = Info.G_ENode
            Dim k As Integer

            ' k is an extra anchorage multiple in diameters. It is SYS_Bar_Lo_Add when the
            ' start-side top record of span SNode + 1 has E_k above zero, otherwise 0. Only the
            ' layer 1 support branches add it to their factor; layers 2 and 3 use k1 without it.
            k = 0
            If molSYS_VAR.Rebar_List(SNode + 1).A_SNode.A_Top.E_k > 0 Then k = molSYS_VAR.SYS_Bar_Lo_Add

            ' D_Loc is the layer number. Values other than 1, 2 or 3 leave I_Shape as it was, and
            ' the record is still written back unchanged.
            Select Case Info.D_Loc
                Case 1
                    Dim LX1 As Decimal   'kc tu dau thanh toi vi tri bat dau ve thanh hatt
                    Dim LX2 As Decimal   'kc tu dau thanh toi vi tri ket thuc ve thanh hat
                    Dim Y As Decimal     'Truc y ve thanh hatt

                    ' F_SType = 1 means the bar starts inside the span left of SNode, so its level
                    ' comes from that span's D_Dy. Otherwise it starts at the support and takes
                    ' the level of the span to its right. Layer 1 sits one Ao1 below D_Dy: D_Dy
                    ' 500 and Ao1 25 give Y = 475.
                    If Info.F_SType = 1 Then
                        Y = molSYS_VAR.Span_List(SNode).B_Section.D_Dy - molSYS_VAR.SYS_Bar_Ao1
                    Else
                        Y = molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - molSYS_VAR.SYS_Bar_Ao1
                    End If

                    ' D_Y1 is set first so that start branches finding no main bar still carry the
                    ' layer level. A matching main bar overwrites it with its own D_Y1.
                    Info.I_Shape.D_Y1 = Y

                    If Info.F_SType = 1 Then
                        ' The start reaches left of the node's left face by the clear span of span
                        ' SNode divided by SYS_Bar_Div_Top_1, through Round_50. A clear span of
                        ' 6000 with divisor 4 puts LX1 at XL_Node(SNode) − Round_50(1500).
                        LX1 = XL_Node(SNode) - Round_50(X_ClearSpan(SNode) / molSYS_VAR.SYS_Bar_Div_Top_1)
                        Info.I_Shape.A_Type = 1
                        Info.I_Shape.B_X1 = LX1
                        Info.I_Shape.G_Xt1 = LX1
                    Else
                        ' A layer 1 bar that starts at a support follows the first main top bar
                        ' starting at the same node. It copies that bar's start X, level and Xt1.
                        ' If that bar has a start hook (type 2 with I_L1 > 0, or type 3), it also
                        ' copies the hook level E_Y2 and length I_L1 and becomes type 2. Exit For
                        ' keeps only the first match.
                        Dim f As Boolean = False
                        For j As Integer = 1 To molSYS_VAR.Bar_Main_Top_Num
                            If SNode = molSYS_VAR.Bar_Main_Top_List(j).D_SNode Then
                                Dim Shape = molSYS_VAR.Bar_Main_Top_List(j).F_Shape
                                Info.I_Shape.B_X1 = Shape.B_X1
                                Info.I_Shape.D_Y1 = Shape.D_Y1
                                Info.I_Shape.G_Xt1 = Shape.G_Xt1
                                If (Shape.A_Type = 2 And Shape.I_L1 > 0) Or Shape.A_Type = 3 Then
                                    Info.I_Shape.A_Type = 2
                                    Info.I_Shape.E_Y2 = Shape.E_Y2
                                    Info.I_Shape.I_L1 = Shape.I_L1
                                Else
                                    Info.I_Shape.A_Type = 1
                                End If
                                f = True
                                Exit For
                            End If
                        Next
                        ' With no matching main bar, the start is anchored by support type. The
                        ' bar reaches back from the support's right face by (factor + k)
                        ' diameters, where the factor is Loc, Lov or Lod. Types 3, 5 and 6 set
                        ' neither a start X nor A_Type here.
                        If f = False Then
                            Select Case molSYS_VAR.Support_List(SNode).A_Type
                                Case 3, 5, 6
                                    'To nothing
                                Case 1, 7
                                    'tu truoc goi toi 
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Loc_Top + k
                                    ' Factor 30, k 0 and Fi 20 give ii = 30, so LX1 lies 600 to
                                    ' the left of XR_Node(SNode).
                                    LX1 = XR_Node(SNode) - ii * Fi
                                    Info.I_Shape.A_Type = 1
                                    Info.I_Shape.B_X1 = LX1
                                    Info.I_Shape.G_Xt1 = LX1
                                Case 2
                                    ' Type 2 supports use the SYS_Bar_Lov_Top factor, with the
                                    ' same straight geometry as types 1 and 7.
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Lov_Top + k
                                    LX1 = XR_Node(SNode) - ii * Fi
                                    Info.I_Shape.A_Type = 1
                                    Info.I_Shape.B_X1 = LX1
                                    Info.I_Shape.G_Xt1 = LX1
                                Case 4
                                    ' Type 4 supports use the SYS_Bar_Lod_Top factor.
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Lod_Top + k
                                    LX1 = XR_Node(SNode) - ii * Fi
                                    Info.I_Shape.A_Type = 1
                                    Info.I_Shape.B_X1 = LX1
                                    Info.I_Shape.G_Xt1 = LX1
                            End Select
                        End If
                    End If

                    ' k is recomputed from the end-side top record of span ENode, so the start and
                    ' end anchorages can use different multiples.
                    If molSYS_VAR.Rebar_List(ENode).C_ENode.A_Top.E_k = 0 Then k = 0 Else k = molSYS_VAR.SYS_Bar_Lo_Add

                    'Tim vi tri ket thuc thanh hatt
                    If Info.H_EType = 1 Then
                        ' Mirror of the start: the end reaches right of XR_Node(ENode) by the
                        ' clear span of span ENode + 1 divided by SYS_Bar_Div_Top_1. A_Type stays
                        ' as the start step left it.
                        LX2 = XR_Node(ENode) + Round_50(X_ClearSpan(ENode + 1) / molSYS_VAR.SYS_Bar_Div_Top_1)
                        Info.I_Shape.C_X2 = LX2
                        Info.I_Shape.H_Xt2 = LX2
                    Else
                        ' The end follows the first main top bar ending at ENode and copies its
                        ' end X and Xt2. An end hook on that bar (type 2 with J_L2 > 0, or type 3)
                        ' adds 1 to A_Type and copies F_Y3 and J_L2. A bar hooked at both ends
                        ' therefore reaches type 3.
                        Dim f As Boolean = False
                        For j As Integer = 1 To molSYS_VAR.Bar_Main_Top_Num
                            If ENode = molSYS_VAR.Bar_Main_Top_List(j).E_ENode Then
                                Dim Shape = molSYS_VAR.Bar_Main_Top_List(j).F_Shape
                                Info.I_Shape.C_X2 = Shape.C_X2
                                Info.I_Shape.H_Xt2 = Shape.H_Xt2
                                If (Shape.A_Type = 2 And Shape.J_L2 > 0) Or Shape.A_Type = 3 Then
                                    Info.I_Shape.A_Type += 1
                                    Info.I_Shape.F_Y3 = Shape.F_Y3
                                    Info.I_Shape.J_L2 = Shape.J_L2
                                End If
                                f = True
                                Exit For
                            End If
                        Next
                        ' Without a matching main bar, the end reaches (factor + k) diameters past
                        ' the support's left face, mirroring the start cases. Types 3, 5 and 6
                        ' again leave the end unset.
                        If f = False Then
                            Select Case molSYS_VAR.Support_List(ENode).A_Type
                                Case 3, 5, 6
                                    'To nothing
                                Case 1, 7
                                    'tu truoc goi toi 
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Loc_Top + k
                                    ' Factor 30, k 1 and Fi 16 give ii = 31, so LX2 lies 496 right
                                    ' of XL_Node(ENode).
                                    LX2 = XL_Node(ENode) + ii * Fi
                                    Info.I_Shape.C_X2 = LX2
                                    Info.I_Shape.H_Xt2 = LX2
                                Case 2
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Lov_Top + k
                                    LX2 = XL_Node(ENode) + ii * Fi
                                    Info.I_Shape.C_X2 = LX2
                                    Info.I_Shape.H_Xt2 = LX2
                                Case 4
                                    Dim ii As Integer = molSYS_VAR.SYS_Bar_Lod_Top + k
                                    LX2 = XL_Node(ENode) + ii * Fi
                                    Info.I_Shape.C_X2 = LX2
                                    Info.I_Shape.H_Xt2 = LX2
                            End Select
                        End If
                    End If
                Case 2  'bar goi tu have
                    Dim LX1 As Decimal   'kc tu dau thanh toi vi tri bat dau ve thanh hatt
                    Dim LX2 As Decimal   'kc tu dau thanh toi vi tri ket thuc ve thanh hatt
                    Dim Y As Decimal     'Truc y ve thanh hatt

                    ' Layer 2 sits two Ao1 below the span's D_Dy: D_Dy 500 and Ao1 25 give Y =
                    ' 450.
                    If Info.F_SType = 1 Then
                        Y = molSYS_VAR.Span_List(SNode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                    Else
                        Y = molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                    End If

                    Info.I_Shape.D_Y1 = Y

                    If Info.F_SType = 1 Then
                        ' The divisor comes from the mid-span top record of span SNode.
                        ' SYS_Bar_Div_Top_2 is used when its C_m is 0 and its A_n is below the
                        ' A_Capacity of the span's Bar_Capacity entry. Otherwise SYS_Bar_Div_Top_1
                        ' is used.
                        If molSYS_VAR.Rebar_List(SNode).B_MNode.A_Top.C_m = 0 And molSYS_VAR.Rebar_List(SNode).B_MNode.A_Top.A_n < Bar_Capacity(molSYS_VAR.Span_List(SNode).E_BarCapacity_ID).A_Capacity Then
                            LX1 = XL_Node(SNode) - Round_50(X_ClearSpan(SNode) / molSYS_VAR.SYS_Bar_Div_Top_2)
                        Else
                            LX1 = XL_Node(SNode) - Round_50(X_ClearSpan(SNode) / molSYS_VAR.SYS_Bar_Div_Top_1)
                        End If
                        Info.I_Shape.A_Type = 1
                        Info.I_Shape.B_X1 = LX1
                        Info.I_Shape.G_Xt1 = LX1
                    Else
                        ' k1 is the anchorage factor in diameters and a is the support width A_B,
                        ' both chosen by support type. k1 defaults to SYS_Bar_Lov_Top, and a stays
                        ' 0 for types 5 and 6, which read no width.
                        Dim k1 As Integer = molSYS_VAR.SYS_Bar_Lov_Top
                        Dim a As Decimal
                        Select Case molSYS_VAR.Support_List(SNode).A_Type
                            Case 1, 7
                                k1 = molSYS_VAR.SYS_Bar_Loc_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 2, 3
                                k1 = molSYS_VAR.SYS_Bar_Lov_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 4
                                k1 = molSYS_VAR.SYS_Bar_Lod_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 5, 6
                        End Select
                        ' When Check_Can_Extend_Top_LeftNode reports False, the bar must anchor
                        ' inside support SNode. Otherwise the final Else just reaches k1 × Fi back
                        ' from the right face.
                        If Check_Can_Extend_Top_LeftNode(SNode) = False Then
                            ' With SYS_CACH_TINH_NEO = 2, the bar hooks down to near the bottom of
                            ' the right-hand span without checking the support width. Any other
                            ' value first tests whether the width holds a straight anchorage.
                            If molSYS_VAR.SYS_CACH_TINH_NEO = 2 Then
                                Select Case molSYS_VAR.Support_List(SNode).A_Type
                                    Case 5, 6
                                        Info.I_Shape.A_Type = 1
                                        ' Types 5 and 6 end straight, two Ao1 inside the left
                                        ' face, with no hook.
                                        Info.I_Shape.B_X1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1

                                        Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case Else
                                        Info.I_Shape.A_Type = 2
                                        Info.I_Shape.B_X1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                        ' The hook level is span SNode + 1's D_Dy − B_H + 2·Ao1,
                                        ' and its length is B_H − 4·Ao. B_H 500 and Ao 25 give
                                        ' I_L1 = 400.
                                        Info.I_Shape.E_Y2 = molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - _
                                                            molSYS_VAR.Span_List(SNode + 1).B_Section.B_H + _
                                                            2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                        Info.I_Shape.I_L1 = molSYS_VAR.Span_List(SNode + 1).B_Section.B_H - 4 * molSYS_VAR.SYS_Bar_Ao
                                End Select
                            Else
                                Select Case molSYS_VAR.Support_List(SNode).A_Type
                                    Case 1, 2
                                        ' The anchorage is straight when the width holds k1 × Fi
                                        ' plus two Ao1. k1 30, Fi 20 and Ao1 25 need a ≥ 650.
                                        If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX1 = XR_Node(SNode) - k1 * Fi
                                            Info.I_Shape.A_Type = 1
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.G_Xt1 = LX1
                                        Else
                                            ' Otherwise the part that does not fit is turned down.
                                            ' The bar starts two Ao1 inside the left face and
                                            ' hooks down by the shortfall. With a = 400 in the
                                            ' example above, d1 = Round_50(600 − 400 + 50) =
                                            ' Round_50(250), and I_L1 is built the same way with
                                            ' Ao.
                                            Dim d1 As Decimal = Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao)
                                        End If
                                    Case 3, 4
                                        ' Types 3 and 4 use the same width test as types 1 and 2
                                        ' but limit the hook depth in the Else branch.
                                        If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX1 = XR_Node(SNode) - k1 * Fi
                                            Info.I_Shape.A_Type = 1
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.G_Xt1 = LX1
                                        Else
                                            Dim d1 As Decimal = Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                            ' d1 is capped, after rounding, at the support's B_H −
                                            ' D_Dy plus span SNode + 1's D_Dy, less 2·Ao1 and 150.
                                            ' I_L1 takes the smaller of its rounded value and the
                                            ' same bound written with Ao.
                                            If d1 > molSYS_VAR.Support_List(SNode).B_Section.B_H - molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150 Then d1 = molSYS_VAR.Support_List(SNode).B_Section.B_H - molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = Min(Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao), _
                                                molSYS_VAR.Support_List(SNode).B_Section.B_H - molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - _
                                            2 * molSYS_VAR.SYS_Bar_Ao - 150)
                                        End If
                                    Case 5, 6
                                        ' Types 5 and 6 always end straight, two Ao1 inside the
                                        ' left face, whatever the width.
                                        LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.A_Type = 1
                                        Info.I_Shape.B_X1 = LX1
                                        Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case 7
                                        ' At node 0, a type 7 support gets a hook whose depth is
                                        ' the full k1 × Fi, with no width deducted and no
                                        ' Round_50. At other nodes, type 7 follows the width test
                                        ' used by types 1 and 2.
                                        If SNode = 0 Then
                                            Dim d1 As Decimal = k1 * Fi
                                            LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = d1
                                        Else                                    'Xuat hien rbar goi tu duoi len
                                            If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                                LX1 = XR_Node(SNode) - k1 * Fi
                                                Info.I_Shape.A_Type = 1
                                                Info.I_Shape.B_X1 = LX1
                                                Info.I_Shape.G_Xt1 = LX1
                                            Else
                                                Dim d1 As Decimal = Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                                LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                                Info.I_Shape.A_Type = 2
                                                Info.I_Shape.B_X1 = LX1
                                                Info.I_Shape.E_Y2 = Y - d1
                                                Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                                Info.I_Shape.I_L1 = Round_50(k1 * Fi - a + 2 * molSYS_VAR.SYS_Bar_Ao)
                                            End If
                                        End If
                                End Select
                            End If
                        Else
                            ' When the left node allows extension, the bar reaches k1 × Fi back
                            ' from the support's right face with no hook.
                            LX1 = XR_Node(SNode) - k1 * Fi
                            Info.I_Shape.A_Type = 1
                            Info.I_Shape.B_X1 = LX1
                            Info.I_Shape.G_Xt1 = LX1
                        End If

                    End If

                    'Tim vi tri ket thuc thanh hatt
                    If Info.H_EType = 1 Then
                        ' The end divisor comes from span ENode + 1's mid-span record and
                        ' capacity, with the same test as the start. The reach is measured from
                        ' XR_Node(ENode).
                        If molSYS_VAR.Rebar_List(ENode + 1).B_MNode.A_Top.C_m = 0 And molSYS_VAR.Rebar_List(ENode + 1).B_MNode.A_Top.A_n < Bar_Capacity(molSYS_VAR.Span_List(ENode + 1).E_BarCapacity_ID).A_Capacity Then
                            LX2 = XR_Node(ENode) + Round_50(X_ClearSpan(ENode + 1) / molSYS_VAR.SYS_Bar_Div_Top_2)
                        Else
                            LX2 = XR_Node(ENode) + Round_50(X_ClearSpan(ENode + 1) / molSYS_VAR.SYS_Bar_Div_Top_1)
                        End If
                        Info.I_Shape.C_X2 = LX2
                        Info.I_Shape.H_Xt2 = LX2
                    Else
                        ' The end-side factor k1 and support width b are chosen exactly as on the
                        ' start side; b stays 0 for types 5 and 6.
                        Dim k1 As Integer = molSYS_VAR.SYS_Bar_Lov_Top
                        Dim b As Decimal
                        Select Case molSYS_VAR.Support_List(ENode).A_Type
                            Case 1, 7
                                k1 = molSYS_VAR.SYS_Bar_Loc_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 2, 3
                                k1 = molSYS_VAR.SYS_Bar_Lov_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 4
                                k1 = molSYS_VAR.SYS_Bar_Lod_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 5, 6
                        End Select
                        ' This mirrors the start logic, except that end hooks add 1 to A_Type
                        ' instead of setting it, so a start hook recorded earlier is kept.
                        If Check_Can_Extend_Top_RightNode(ENode) = False Then
                            If molSYS_VAR.SYS_CACH_TINH_NEO = 2 Then
                                Select Case molSYS_VAR.Support_List(ENode).A_Type
                                    Case 5, 6
                                        ' Types 5 and 6 keep A_Type unchanged and end straight,
                                        ' two Ao1 inside the right face.
                                        Info.I_Shape.A_Type = Info.I_Shape.A_Type

                                        Info.I_Shape.C_X2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1

                                        Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case Else
                                        Info.I_Shape.A_Type += 1
                                        Info.I_Shape.C_X2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                        ' The end hook drops to span ENode's D_Dy − B_H + 2·Ao1,
                                        ' and its length is that span's B_H − 4·Ao.
                                        Info.I_Shape.F_Y3 = molSYS_VAR.Span_List(ENode).B_Section.D_Dy _
                                                            - molSYS_VAR.Span_List(ENode).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                        Info.I_Shape.J_L2 = molSYS_VAR.Span_List(ENode).B_Section.B_H - 4 * molSYS_VAR.SYS_Bar_Ao

                                End Select
                            Else
                                Select Case molSYS_VAR.Support_List(ENode).A_Type
                                    Case 1, 2
                                        ' The end is straight when b holds k1 × Fi + 2·Ao1; it
                                        ' then reaches k1 × Fi right of the support's left face.
                                        If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX2 = XL_Node(ENode) + k1 * Fi
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.H_Xt2 = LX2
                                        Else
                                            ' F_Y3 is measured from Y, which was fixed from the
                                            ' start-side span, so both hooks hang from the same
                                            ' bar level.
                                            Dim d1 As Decimal = Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao)
                                        End If
                                    ' Types 3 and 4 cap the end hook the same way as on the start
                                    ' side, using support ENode and span ENode.
                                    Case 3, 4
                                        If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX2 = XL_Node(ENode) + k1 * Fi
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.H_Xt2 = LX2
                                        Else
                                            Dim d1 As Decimal = Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                            ' The cap is the support's B_H − D_Dy plus span
                                            ' ENode's D_Dy, less 2·Ao1 and 150. J_L2 takes the
                                            ' smaller of its rounded value and the same bound
                                            ' written with Ao.
                                            If d1 > molSYS_VAR.Support_List(ENode).B_Section.B_H - molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150 Then d1 = molSYS_VAR.Support_List(ENode).B_Section.B_H - molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = Min(Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao), _
                                                molSYS_VAR.Support_List(ENode).B_Section.B_H - molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - _
                                                2 * molSYS_VAR.SYS_Bar_Ao - 150)

                                        End If
                                    ' Types 5 and 6 end straight, two Ao1 inside the right face,
                                    ' whatever the width.
                                    Case 5, 6
                                        LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.C_X2 = LX2
                                        Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case 7
                                        Dim d1 As Decimal
                                        ' At the last node (ENode = Span_Num), type 7 hooks down
                                        ' the full k1 × Fi without deducting b. Other type 7 nodes
                                        ' use the width test.
                                        If ENode = molSYS_VAR.Span_Num Then
                                            d1 = k1 * Fi
                                            LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = d1
                                        Else                              'Xuat hien thanh goi tu duoi len
                                            If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                                LX2 = XL_Node(ENode) + k1 * Fi
                                                Info.I_Shape.C_X2 = LX2
                                                Info.I_Shape.H_Xt2 = LX2
                                            Else
                                                d1 = Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao1)
                                                LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                                Info.I_Shape.A_Type += 1
                                                Info.I_Shape.C_X2 = LX2
                                                Info.I_Shape.F_Y3 = Y - d1
                                                Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                                Info.I_Shape.J_L2 = Round_50(k1 * Fi - b + 2 * molSYS_VAR.SYS_Bar_Ao)
                                            End If
                                        End If
                                End Select
                            End If
                        Else
                            ' When the right node allows extension, the bar reaches k1 × Fi past
                            ' the support's left face with no hook.
                            LX2 = XL_Node(ENode) + k1 * Fi
                            Info.I_Shape.C_X2 = LX2
                            Info.I_Shape.H_Xt2 = LX2
                        End If


                    End If
                Case 3  'GOi tu have
                    Dim LX1 As Decimal   'kc tu dau thanh toi vi tri bat dau ve thanh hatt
                    Dim LX2 As Decimal   'kc tu dau thanh toi vi tri ket thuc ve thanh hatt
                    Dim Y As Decimal     'Truc y ve thanh hatt

                    ' Layer 3 sits three Ao1 below D_Dy: D_Dy 500 and Ao1 25 give Y = 425. Most
                    ' start and end offsets in this layer use 3·Ao1 and 3·Ao.
                    If Info.F_SType = 1 Then
                        Y = molSYS_VAR.Span_List(SNode).B_Section.D_Dy - 3 * molSYS_VAR.SYS_Bar_Ao1
                    Else
                        Y = molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 3 * molSYS_VAR.SYS_Bar_Ao1
                    End If

                    Info.I_Shape.D_Y1 = Y

                    If Info.F_SType = 1 Then
                        ' Layer 3 chooses between SYS_Bar_Div_Top_3 and SYS_Bar_Div_Top_2, using
                        ' the same mid-span capacity test as layer 2.
                        If molSYS_VAR.Rebar_List(SNode).B_MNode.A_Top.C_m = 0 And molSYS_VAR.Rebar_List(SNode).B_MNode.A_Top.A_n < Bar_Capacity(molSYS_VAR.Span_List(SNode).E_BarCapacity_ID).A_Capacity Then
                            LX1 = XL_Node(SNode) - Round_50(X_ClearSpan(SNode) / molSYS_VAR.SYS_Bar_Div_Top_3)
                        Else
                            LX1 = XL_Node(SNode) - Round_50(X_ClearSpan(SNode) / molSYS_VAR.SYS_Bar_Div_Top_2)
                        End If

                        Info.I_Shape.A_Type = 1
                        Info.I_Shape.B_X1 = LX1
                        Info.I_Shape.G_Xt1 = LX1
                    Else
                        ' k1 and the support width a are picked exactly as in layer 2.
                        Dim k1 As Integer = molSYS_VAR.SYS_Bar_Lov_Top
                        Dim a As Decimal
                        Select Case molSYS_VAR.Support_List(SNode).A_Type
                            Case 1, 7
                                k1 = molSYS_VAR.SYS_Bar_Loc_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 2, 3
                                k1 = molSYS_VAR.SYS_Bar_Lov_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 4
                                k1 = molSYS_VAR.SYS_Bar_Lod_Top
                                a = molSYS_VAR.Support_List(SNode).B_Section.A_B
                            Case 5, 6
                        End Select
                        If Check_Can_Extend_Top_LeftNode(SNode) = False Then
                            If molSYS_VAR.SYS_CACH_TINH_NEO = 2 Then
                                ' In this layer, SYS_CACH_TINH_NEO = 2 hooks every support type,
                                ' with no split for 5 and 6. The start sits three Ao1 inside the
                                ' face, and I_L1 is B_H − 5·Ao (B_H 500 and Ao 25 give 375). E_Y2
                                ' is still set with 2·Ao1.
                                Info.I_Shape.A_Type = 2
                                Info.I_Shape.B_X1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao1
                                Info.I_Shape.E_Y2 = molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - _
                                                    molSYS_VAR.Span_List(SNode + 1).B_Section.B_H + _
                                                    2 * molSYS_VAR.SYS_Bar_Ao1
                                Info.I_Shape.G_Xt1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao
                                Info.I_Shape.I_L1 = molSYS_VAR.Span_List(SNode + 1).B_Section.B_H - 5 * molSYS_VAR.SYS_Bar_Ao
                            Else
                                Select Case molSYS_VAR.Support_List(SNode).A_Type
                                    Case 1, 2
                                        ' The width test keeps 2·Ao1, while the bent start and the
                                        ' hook length use 3·Ao1 and 3·Ao.
                                        If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX1 = XR_Node(SNode) - k1 * Fi
                                            Info.I_Shape.A_Type = 1
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.G_Xt1 = LX1
                                        Else
                                            ' k1 30, Fi 20, a 400 and Ao1 25 give d1 =
                                            ' Round_50(600 − 400 + 75) = Round_50(275).
                                            Dim d1 As Decimal = Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao)
                                        End If
                                    Case 3, 4
                                        If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX1 = XR_Node(SNode) - k1 * Fi
                                            Info.I_Shape.A_Type = 1
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.G_Xt1 = LX1
                                        Else
                                            Dim d1 As Decimal = Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao1
                                            ' The same depth cap as in layer 2 applies, still
                                            ' written with 2·Ao1 and 150; I_L1 uses the rounded
                                            ' 3·Ao length or the bound with 2·Ao, whichever is
                                            ' smaller.
                                            If d1 > molSYS_VAR.Support_List(SNode).B_Section.B_H - molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150 Then d1 = molSYS_VAR.Support_List(SNode).B_Section.B_H - molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = Min(Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao), _
                                                                molSYS_VAR.Support_List(SNode).B_Section.B_H - _
                                                                molSYS_VAR.Support_List(SNode).B_Section.D_Dy + molSYS_VAR.Span_List(SNode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao - 150)
                                        End If
                                    Case 5, 6
                                        ' Types 5 and 6 sit two, not three, Ao1 from the face in
                                        ' this layer too.
                                        LX1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.A_Type = 1
                                        Info.I_Shape.B_X1 = LX1
                                        Info.I_Shape.G_Xt1 = XL_Node(SNode) + 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case 7
                                        Dim d1 As Decimal
                                        ' At node 0, type 7 hooks down the full k1 × Fi from three
                                        ' Ao1 inside the left face.
                                        If SNode = 0 Then
                                            d1 = k1 * Fi
                                            LX1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type = 2
                                            Info.I_Shape.B_X1 = LX1
                                            Info.I_Shape.E_Y2 = Y - d1
                                            Info.I_Shape.G_Xt1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.I_L1 = d1
                                        Else                         'xuat hien bar goi tu duoi len
                                            If a >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                                LX1 = XR_Node(SNode) - k1 * Fi
                                                Info.I_Shape.A_Type = 1
                                                Info.I_Shape.B_X1 = LX1
                                                Info.I_Shape.G_Xt1 = LX1
                                            Else
                                                d1 = Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                                LX1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao1
                                                Info.I_Shape.A_Type = 2
                                                Info.I_Shape.B_X1 = LX1
                                                Info.I_Shape.E_Y2 = Y - d1
                                                Info.I_Shape.G_Xt1 = XL_Node(SNode) + 3 * molSYS_VAR.SYS_Bar_Ao
                                                Info.I_Shape.I_L1 = Round_50(k1 * Fi - a + 3 * molSYS_VAR.SYS_Bar_Ao)
                                            End If
                                        End If
                                End Select
                            End If
                        Else
                            ' When the left node allows extension, the start is straight at k1 ×
                            ' Fi back from the support's right face.
                            LX1 = XR_Node(SNode) - k1 * Fi
                            Info.I_Shape.A_Type = 1
                            Info.I_Shape.B_X1 = LX1
                            Info.I_Shape.G_Xt1 = LX1
                        End If
                    End If

                    'Tim vi tri ket thuc thanh hatt
                    If Info.H_EType = 1 Then
                        ' The end divisor is SYS_Bar_Div_Top_3 or SYS_Bar_Div_Top_2, chosen from
                        ' span ENode + 1's mid-span record.
                        If molSYS_VAR.Rebar_List(ENode + 1).B_MNode.A_Top.C_m = 0 And molSYS_VAR.Rebar_List(ENode + 1).B_MNode.A_Top.A_n < Bar_Capacity(molSYS_VAR.Span_List(ENode + 1).E_BarCapacity_ID).A_Capacity Then
                            LX2 = XR_Node(ENode) + Round_50(X_ClearSpan(ENode + 1) / molSYS_VAR.SYS_Bar_Div_Top_3)
                        Else
                            LX2 = XR_Node(ENode) + Round_50(X_ClearSpan(ENode + 1) / molSYS_VAR.SYS_Bar_Div_Top_2)
                        End If
                        Info.I_Shape.C_X2 = LX2
                        Info.I_Shape.H_Xt2 = LX2
                    Else
                        ' The end-side factor k1 and width b are chosen as on the start side.
                        Dim k1 As Integer = molSYS_VAR.SYS_Bar_Lov_Top
                        Dim b As Decimal
                        Select Case molSYS_VAR.Support_List(ENode).A_Type
                            Case 1, 7
                                k1 = molSYS_VAR.SYS_Bar_Loc_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 2, 3
                                k1 = molSYS_VAR.SYS_Bar_Lov_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 4
                                k1 = molSYS_VAR.SYS_Bar_Lod_Top
                                b = molSYS_VAR.Support_List(ENode).B_Section.A_B
                            Case 5, 6
                        End Select
                        If Check_Can_Extend_Top_RightNode(ENode) = False Then
                            If molSYS_VAR.SYS_CACH_TINH_NEO = 2 Then
                                ' With SYS_CACH_TINH_NEO = 2, the end always gains a hook, adding
                                ' 1 to A_Type. It sits three Ao1 inside the right face, with
                                ' length B_H − 5·Ao of span ENode.
                                Info.I_Shape.A_Type += 1
                                Info.I_Shape.C_X2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao1
                                Info.I_Shape.F_Y3 = molSYS_VAR.Span_List(ENode).B_Section.D_Dy _
                                                    - molSYS_VAR.Span_List(ENode).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                Info.I_Shape.H_Xt2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao
                                Info.I_Shape.J_L2 = molSYS_VAR.Span_List(ENode).B_Section.B_H - 5 * molSYS_VAR.SYS_Bar_Ao
                            Else
                                Select Case molSYS_VAR.Support_List(ENode).A_Type
                                    Case 1, 2
                                        ' The end is straight if b holds k1 × Fi + 2·Ao1;
                                        ' otherwise it hooks by the shortfall using 3·Ao1 and
                                        ' 3·Ao.
                                        If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX2 = XL_Node(ENode) + k1 * Fi
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.H_Xt2 = LX2
                                        Else
                                            Dim d1 As Decimal = Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao)
                                        End If
                                    Case 3, 4
                                        If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                            LX2 = XL_Node(ENode) + k1 * Fi
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.H_Xt2 = LX2
                                        Else
                                            Dim d1 As Decimal = Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                            LX2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao1
                                            ' The end hook depth is capped at support ENode's B_H
                                            ' − D_Dy plus span ENode's D_Dy, less 2·Ao1 and 150,
                                            ' as on the start side.
                                            If d1 > molSYS_VAR.Support_List(ENode).B_Section.B_H - molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150 Then d1 = molSYS_VAR.Support_List(ENode).B_Section.B_H - molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 - 150
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = Min(Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao), _
                                                                molSYS_VAR.Support_List(ENode).B_Section.B_H - _
                                                                molSYS_VAR.Support_List(ENode).B_Section.D_Dy + molSYS_VAR.Span_List(ENode).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao - 150)
                                        End If
                                    Case 5, 6
                                        ' Types 5 and 6 end straight, two Ao1 inside the right
                                        ' face.
                                        LX2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao1
                                        Info.I_Shape.C_X2 = LX2
                                        Info.I_Shape.H_Xt2 = XR_Node(ENode) - 2 * molSYS_VAR.SYS_Bar_Ao
                                    Case 7
                                        Dim d1 As Decimal
                                        ' At the last node, type 7 hooks the full k1 × Fi from
                                        ' three Ao1 inside the right face.
                                        If ENode = molSYS_VAR.Span_Num Then
                                            d1 = k1 * Fi
                                            LX2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao1
                                            Info.I_Shape.A_Type += 1
                                            Info.I_Shape.C_X2 = LX2
                                            Info.I_Shape.F_Y3 = Y - d1
                                            Info.I_Shape.H_Xt2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao
                                            Info.I_Shape.J_L2 = d1
                                        Else                    'Xuat hien bar goi tu duoi len
                                            If b >= k1 * Fi + 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                                LX2 = XL_Node(ENode) + k1 * Fi
                                                Info.I_Shape.C_X2 = LX2
                                                Info.I_Shape.H_Xt2 = LX2
                                            Else
                                                d1 = Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao1)
                                                LX2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao1
                                                Info.I_Shape.A_Type += 1
                                                Info.I_Shape.C_X2 = LX2
                                                Info.I_Shape.F_Y3 = Y - d1
                                                Info.I_Shape.H_Xt2 = XR_Node(ENode) - 3 * molSYS_VAR.SYS_Bar_Ao
                                                Info.I_Shape.J_L2 = Round_50(k1 * Fi - b + 3 * molSYS_VAR.SYS_Bar_Ao)
                                            End If
                                        End If
                                End Select
                            End If
                        Else
                            ' When the right node allows extension, the bar reaches k1 × Fi past
                            ' the support's left face.
                            LX2 = XL_Node(ENode) + k1 * Fi
                            Info.I_Shape.C_X2 = LX2
                            Info.I_Shape.H_Xt2 = LX2
                        End If
                    End If
            End Select
            ' The updated record is stored back at index i. Info was read into a local, so for
            ' value-type records the edits above reach the list only through this assignment.
            molSYS_VAR.Bar_Add_Top_List(i) = Info
        Next
    End Sub

End Module
