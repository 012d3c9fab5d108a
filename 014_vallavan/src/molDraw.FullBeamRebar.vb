' Builds a per-span table of rebar counts and diameters for a multi-span beam, and drives the full
' drawing of the beam in AutoCAD. Get_Rebar_List reads the module-level main and additional bar
' lists for the top and bottom faces. It fills Rebar_List with values at the start, middle and end
' of each span, taking the first bar that matches for each slot. The two ReList routines sort the
' additional-bar lists in place, and Draw_Full_Beam_Ex runs them first. Because the first match
' wins, that sorting decides which bar a slot receives.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Partial Module molDraw
    ''' <summary>
    ''' Span icar lies between node icar-1 and node icar, so a bar covers span 2 when its start node
    ''' is at most 1 and its end node is at least 2. Each search loop below stops at its first
    ''' match, so list order decides which bar a slot gets.
    ''' </summary>
    Sub Get_Rebar_List()

        Dim myInfo As molSYS_TYPE.Beam_Rebar_Info

        ' Every span entry first gets the never-assigned local myInfo, so any slot that no bar
        ' matches keeps that value and nothing left from an earlier call.
        Dim icar As Integer
        For icar = 1 To Span_Num
            Rebar_List(icar) = myInfo
        Next

        For icar = 1 To Span_Num
            Dim jcar As Integer
            ' A main bottom bar that covers the span gives the same count and diameter to all
            ' three sections of the span.
            For jcar = 1 To Bar_Main_Bottom_Num
                With Bar_Main_Bottom_List(jcar)
                    If .D_SNode <= icar - 1 And .E_ENode >= icar Then
                        Rebar_List(icar).A_SNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(icar).A_SNode.B_Bottom.B_i = .B_Fi

                        Rebar_List(icar).B_MNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(icar).B_MNode.B_Bottom.B_i = .B_Fi

                        Rebar_List(icar).C_ENode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(icar).C_ENode.B_Bottom.B_i = .B_Fi
                        Exit For
                    End If
                End With
            Next

            ' D_Loc 1 bottom additional bars fill the C_m/D_j slot at all three sections whenever
            ' they cover the span.
            For jcar = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(jcar)
                    If .D_Loc = 1 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).A_SNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(icar).A_SNode.B_Bottom.D_j = .B_Fi

                            Rebar_List(icar).B_MNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(icar).B_MNode.B_Bottom.D_j = .B_Fi

                            Rebar_List(icar).C_ENode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(icar).C_ENode.B_Bottom.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            ' D_Loc 2 bars always reach the middle section. At a span end where the bar itself
            ' stops, that section gets the bar only when its type there is 2. Example: a bar from
            ' node 1 to node 3 with F_SType 1 fills the start of span 3 but not the start of span
            ' 2.
            For jcar = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(jcar)
                    If .D_Loc = 2 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).B_MNode.B_Bottom.E_k = .C_Quantity
                            Rebar_List(icar).B_MNode.B_Bottom.F_t = .B_Fi

                            ' The bar starts exactly at this span's start node, so its start type
                            ' decides. A bar that starts at an earlier node runs through this node
                            ' and is always counted.
                            If .E_SNode = icar - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(icar).A_SNode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(icar).A_SNode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(icar).A_SNode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(icar).A_SNode.B_Bottom.F_t = .B_Fi
                            End If

                            ' Same rule at the end: the type is checked only when the bar stops at
                            ' node icar.
                            If .G_ENode = icar Then
                                If .H_EType = 2 Then
                                    Rebar_List(icar).C_ENode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(icar).C_ENode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(icar).C_ENode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(icar).C_ENode.B_Bottom.F_t = .B_Fi
                            End If

                            Exit For
                        End If
                    End If
                End With
            Next

            ' Same start and end rules as the D_Loc 2 block, writing into the G_k3/H_t3 slot.
            For jcar = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(jcar)
                    If .D_Loc = 3 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).B_MNode.B_Bottom.G_k3 = .C_Quantity
                            Rebar_List(icar).B_MNode.B_Bottom.H_t3 = .B_Fi

                            If .E_SNode = icar - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(icar).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(icar).A_SNode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(icar).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(icar).A_SNode.B_Bottom.H_t3 = .B_Fi
                            End If

                            If .G_ENode = icar Then
                                If .H_EType = 2 Then
                                    Rebar_List(icar).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(icar).C_ENode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(icar).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(icar).C_ENode.B_Bottom.H_t3 = .B_Fi
                            End If

                            Exit For
                        End If
                    End If
                End With
            Next

            ' Main top bars fill A_Top at all three sections under the same coverage test used for
            ' main bottom bars.
            For jcar = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(jcar)
                    If .D_SNode <= icar - 1 And .E_ENode >= icar Then
                        Rebar_List(icar).A_SNode.A_Top.A_n = .C_Quantity
                        Rebar_List(icar).A_SNode.A_Top.B_i = .B_Fi

                        Rebar_List(icar).B_MNode.A_Top.A_n = .C_Quantity
                        Rebar_List(icar).B_MNode.A_Top.B_i = .B_Fi

                        Rebar_List(icar).C_ENode.A_Top.A_n = .C_Quantity
                        Rebar_List(icar).C_ENode.A_Top.B_i = .B_Fi
                        Exit For
                    End If
                End With
            Next

            ' Start-section test for top additional bars: the bar must start at or before node
            ' icar-1 and pass beyond it. A bar that ends exactly at node icar-1 still counts when
            ' H_EType is 1. Example: a bar from node 0 to node 1 with H_EType 1 is recorded at the
            ' start of span 1 and also at the start of span 2.
            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 1 Then
                        If .E_SNode <= icar - 1 And (.G_ENode > icar - 1 Or (.G_ENode = icar - 1 And .H_EType = 1)) Then
                            Rebar_List(icar).A_SNode.A_Top.C_m = .C_Quantity
                            Rebar_List(icar).A_SNode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 2 Then
                        If .E_SNode <= icar - 1 And (.G_ENode > icar - 1 Or (.G_ENode = icar - 1 And .H_EType = 1)) Then
                            Rebar_List(icar).A_SNode.A_Top.E_k = .C_Quantity
                            Rebar_List(icar).A_SNode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 3 Then
                        If .E_SNode <= icar - 1 And (.G_ENode > icar - 1 Or (.G_ENode = icar - 1 And .H_EType = 1)) Then
                            Rebar_List(icar).A_SNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(icar).A_SNode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            ' End-section test, the mirror of the start test: the bar must reach node icar and
            ' start before it. A bar that starts exactly at node icar counts only when F_SType is
            ' 1, so a bar from node 2 onward with F_SType 1 appears at the end of span 2.
            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 1 Then
                        If .G_ENode >= icar And (.E_SNode < icar Or (.E_SNode = icar And .F_SType = 1)) Then
                            Rebar_List(icar).C_ENode.A_Top.C_m = .C_Quantity
                            Rebar_List(icar).C_ENode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 2 Then
                        If .G_ENode >= icar And (.E_SNode < icar Or (.E_SNode = icar And .F_SType = 1)) Then
                            Rebar_List(icar).C_ENode.A_Top.E_k = .C_Quantity
                            Rebar_List(icar).C_ENode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 3 Then
                        If .G_ENode >= icar And (.E_SNode < icar Or (.E_SNode = icar And .F_SType = 1)) Then
                            Rebar_List(icar).C_ENode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(icar).C_ENode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            ' Middle-section top additional bars use the plain coverage test, with no end types
            ' involved.
            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 1 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).B_MNode.A_Top.C_m = .C_Quantity
                            Rebar_List(icar).B_MNode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 2 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).B_MNode.A_Top.E_k = .C_Quantity
                            Rebar_List(icar).B_MNode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For jcar = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(jcar)
                    If .D_Loc = 3 Then
                        If .E_SNode <= icar - 1 And .G_ENode >= icar Then
                            Rebar_List(icar).B_MNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(icar).B_MNode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the complete beam at insertion point Xo, Yo. It first sorts both additional-bar lists,
    ''' then runs the shaping and naming routines, then the drawing routines. The order of these
    ''' calls is kept as written.
    ''' </summary>
    Sub Draw_Full_Beam_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal)

        'START Ve duong van de
        Call ReList_Bar_Add_Bottom()

        Call ReList_Bar_Add_Top()

        ' Shaping and naming run before any drawing call, so each Draw_ routine below works on
        ' bars that are already shaped and named.
        Call Bar_Main_Top_Shaped()
        Call Bar_Add_Top_Shaped()
        Call Bar_Main_Bottom_Shaped()
        Call Bar_Add_Bottom_Shaped()

        Call Bar_Typical_Mid_Shaped()
        Call Bar_Typical_Top_Shaped()
        Call Bar_Main_Bottom_Named()
        Call Bar_Add_Bottom_Named()
        Call Bar_Main_Top_Named()
        Call Bar_Add_Top_Named()
        Call Bar_Typical_Top_Named()
        Call Stirrup_Named_Shaped()
        Call Hungbar_Named_Shaped()
        Call Bar_Typical_Mid_Named()
        Call CONKE_Shaped_Named()

        ' Get_Y_Limit is given Yo before any geometry is drawn, and the axis, spans and supports
        ' are drawn before the bars.
        Call Get_Y_Limit(Yo)
        Call Draw_Axis(Xo, Yo)

        Call Draw_Span(Xo, Yo, General_Info.D_EL)

        Call Draw_Support(Xo, Yo)

        Call Draw_Bar_Main_Bottom(Xo, Yo)
        Call Draw_Bar_Add_Bottom(Xo, Yo)

        Call Draw_Bar_Main_Top(Xo, Yo)
        Call Draw_Bar_Add_Top(Xo, Yo)
        Call Draw_Bar_Typical_Top(Xo, Yo)
        Call Draw_Stirrup(Xo, Yo)
        Call Draw_Hungbar(Xo, Yo)
        Call Draw_Bar_Typical_Mid(Xo, Yo)
        Call Draw_End_Steel_Note(Xo, Yo)
        Call Draw_Top_Dim(Xo, Yo)
        Call Draw_Stirrup_Dim(Xo, Yo)

        Call Draw_CosCD(Xo, Yo)

        Call Section_Collected(Xo, Yo)
        Call Draw_Section_Label(Xo, Yo)
        Call Draw_Section(Xo, Yo)

        Call Thong_Ke_Collected(Xo, Yo)

        ' The title is placed 1000 units right of Xo and 15.2 small text heights below Min_Y.
        ' Min_Y is read only after every drawing call above has run. %%u is the AutoCAD control
        ' code that underlines the text.
        Call Add_Text_L_BIGText_with_Layer(Xo + 1000, Min_Y - 15.2 * SYS_D_TextH_SM, "%%uKẾT CẤU DẦM " & General_Info.A_Label.Trim, "LA.TEXT")

        ' Delta_H is twice the vertical extent, scaled, plus 5000. Example: with Max_Y - Min_Y =
        ' 300 and a scale factor of 1, Delta_H = 600 + 5000 = 5600.
        Delta_H = 2 * (Max_Y - Min_Y) * SYS_Draw_Scale_factor + 5000
        'END Ve duong van de
    End Sub
    ''' <summary>
    ''' Exchange sort of the 1-based bottom additional-bar list. It orders bars by ascending start
    ''' node and puts D_Loc 1 bars ahead of the others that share a start node. With fewer than two
    ''' bars the loops do not run.
    ''' </summary>
    Sub ReList_Bar_Add_Bottom()
        Dim i As Integer, j As Integer
        Dim ii As molSYS_TYPE.Bar_Add_Info, jj As molSYS_TYPE.Bar_Add_Info

        For i = 1 To Bar_Add_Bottom_Num - 1
            For j = i + 1 To Bar_Add_Bottom_Num
                ii = Bar_Add_Bottom_List(i)
                jj = Bar_Add_Bottom_List(j)
                Dim Q As Boolean
                Q = False

                ' A later bar with a smaller start node always moves forward, so position i ends
                ' each outer pass holding a bar with the smallest start node among positions i to
                ' the end.
                If ii.E_SNode > jj.E_SNode Then Q = True

                ' For equal start nodes, a later D_Loc 1 bar is swapped forward even when the bar
                ' at i is also D_Loc 1.
                If ii.E_SNode = jj.E_SNode And jj.D_Loc = 1 Then Q = True

                If Q Then
                    Bar_Add_Bottom_List(i) = jj
                    Bar_Add_Bottom_List(j) = ii
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same exchange sort for the top additional bars, with one extra tie-break on start type.
    ''' </summary>
    Sub ReList_Bar_Add_Top()
        Dim i As Integer, j As Integer
        Dim ii As molSYS_TYPE.Bar_Add_Info, jj As molSYS_TYPE.Bar_Add_Info

        For i = 1 To Bar_Add_Top_Num - 1
            For j = i + 1 To Bar_Add_Top_Num
                ii = Bar_Add_Top_List(i)
                jj = Bar_Add_Top_List(j)
                Dim Q As Boolean
                Q = False

                If ii.E_SNode > jj.E_SNode Then Q = True

                If ii.E_SNode = jj.E_SNode And jj.D_Loc = 1 Then Q = True

                ' When two bars share both start node and D_Loc, a later bar with F_SType 1 is
                ' pulled ahead. Get_Rebar_List then meets that bar first in its first-match
                ' searches.
                If ii.E_SNode = jj.E_SNode And ii.D_Loc = jj.D_Loc And jj.F_SType = 1 Then Q = True

                If Q Then
                    Bar_Add_Top_List(i) = jj
                    Bar_Add_Top_List(j) = ii
                End If
            Next
        Next
    End Sub

End Module
