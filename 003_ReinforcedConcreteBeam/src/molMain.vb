' Stores a continuous beam's reinforcement in two forms and moves data between them, then uses
' both forms to fill the beam editor forms. The bar lists give each bar a start node, an end node,
' a layer, end types, a count and a diameter. Get_Rebar_List turns those lists into Rebar_List,
' which holds counts and diameters at the start, middle and end point of each span. Get_Bar_List
' works the other way: it groups spans whose sections match and turns stretches of matching
' per-point data back into bars. The ReList_* and Select_* routines read both forms and the
' Bar_Capacity limits, so the editor offers only node, end-type and quantity choices that do not
' collide with existing bars. Beam_Full_Modify and Beam_Section_Modify load a stored beam and open
' the matching dialog.
Option Explicit On
''' <summary>
''' Spans run from 1 to Span_Num and nodes from 0 to Span_Num, and span i lies between node i-1 and
''' node i. Bars store node numbers, while Rebar_List and Span_List are indexed by span, so code
''' often converts between them with +1 or -1.
''' </summary>
Module molMain
    ''' <summary>
    ''' Rebuilds Rebar_List from the four bar lists. A bar covers span i when its start node is at
    ''' most i-1 and its end node is at least i. For each slot, the first matching bar in list order
    ''' wins because of the Exit For. Main bars fill the start, middle and end points alike.
    ''' Additional bars fill the node points according to their start and end types.
    ''' ReList_ABB_Quantity and several ReList_ATB_* routines call this first so that the per-span
    ''' data they read is current.
    ''' </summary>
    Sub Get_Rebar_List()
        ' No_Value is never assigned, so copying it resets each span's entry to the default
        ' Beam_Rebar_Info. A slot that no bar reaches therefore reads as zero, and the rest of the
        ' module treats zero as "no bars here".
        Dim No_Value As Beam_Rebar_Info
        For i As Integer = 1 To Span_Num
            Rebar_List(i) = No_Value
        Next
        'Tìm Các Thép Chính Đáy
        For i = 1 To Span_Num
            ' Example: a bar with D_SNode 1 and E_ENode 3 covers span 2 (1 <= 1 and 3 >= 2) and
            ' span 3 (1 <= 2 and 3 >= 3). It does not cover span 1, because 1 <= 0 fails.
            For j = 1 To Bar_Main_Bottom_Num
                With Bar_Main_Bottom_List(j)
                    If .D_SNode <= i - 1 And .E_ENode >= i Then
                        ' Count and diameter go to all three points of the span, so a main bottom
                        ' bar leaves no gap at its node points.
                        Rebar_List(i).A_SNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(i).A_SNode.B_Bottom.B_i = .B_Fi
                        Rebar_List(i).B_MNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(i).B_MNode.B_Bottom.B_i = .B_Fi
                        Rebar_List(i).C_ENode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(i).C_ENode.B_Bottom.B_i = .B_Fi
                        Exit For
                    End If
                End With
            Next
        Next
        'Tìm Các Thép Bên Đáy
        For i = 1 To Span_Num
            'Mặc Lớp 1 : cách An_d2
            For j = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(j)
                    ' Layer-1 bottom bars use the same plain coverage test as the main bars and
                    ' also fill all three points.
                    If .D_Loc = 1 Then
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            Rebar_List(i).A_SNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(i).A_SNode.B_Bottom.D_j = .B_Fi
                            Rebar_List(i).B_MNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(i).B_MNode.B_Bottom.D_j = .B_Fi
                            Rebar_List(i).C_ENode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(i).C_ENode.B_Bottom.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Mặc Lớp 2 : cách An_d4
            For j = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(j)
                    If .D_Loc = 2 Then
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            ' For layers 2 and 3 the middle point always gets the bar. A node
                            ' point that the bar starts or ends on gets it only when that end's
                            ' type is 2. A bar that began at an earlier node runs through the
                            ' span's start node and fills it whatever its start type. Example:
                            ' E_SNode 2 with F_SType 3 leaves span 3's start at zero while span
                            ' 3's middle holds the bar.
                            Rebar_List(i).B_MNode.B_Bottom.E_k = .C_Quantity
                            Rebar_List(i).B_MNode.B_Bottom.F_t = .B_Fi

                            'Theo Phương ngang
                            If .E_SNode = i - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(i).A_SNode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(i).A_SNode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(i).A_SNode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(i).A_SNode.B_Bottom.F_t = .B_Fi
                            End If

                            ' Same rule at the end point. A bar that ends exactly at node i fills
                            ' span i's end only for end type 2, and a bar that reaches beyond node
                            ' i fills it whatever its end type.
                            If .G_ENode = i Then
                                If .H_EType = 2 Then
                                    Rebar_List(i).C_ENode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(i).C_ENode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(i).C_ENode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(i).C_ENode.B_Bottom.F_t = .B_Fi
                            End If
                            Exit For
                        End If
                    End If
                End With
            Next

            For j = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(j)
                    ' Layer 3 follows the layer-2 node rules and writes G_k3 and H_t3.
                    If .D_Loc = 3 Then
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            Rebar_List(i).B_MNode.B_Bottom.G_k3 = .C_Quantity
                            Rebar_List(i).B_MNode.B_Bottom.H_t3 = .B_Fi

                            'Theo Phương ngang
                            If .E_SNode = i - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(i).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(i).A_SNode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(i).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(i).A_SNode.B_Bottom.H_t3 = .B_Fi
                            End If

                            If .G_ENode = i Then
                                If .H_EType = 2 Then
                                    Rebar_List(i).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(i).C_ENode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(i).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(i).C_ENode.B_Bottom.H_t3 = .B_Fi
                            End If
                            Exit For
                        End If
                    End If
                End With
            Next
        Next

        'Tìm Các Thép Chính Đỉnh
        For i = 1 To Span_Num
            For j = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(j)
                    If .D_SNode <= i - 1 And .E_ENode >= i Then
                        ' Main top bars, like main bottom bars, fill the start, middle and end
                        ' points of every span they cover.
                        Rebar_List(i).A_SNode.A_Top.A_n = .C_Quantity
                        Rebar_List(i).A_SNode.A_Top.B_i = .B_Fi
                        Rebar_List(i).B_MNode.A_Top.A_n = .C_Quantity
                        Rebar_List(i).B_MNode.A_Top.B_i = .B_Fi
                        Rebar_List(i).C_ENode.A_Top.A_n = .C_Quantity
                        Rebar_List(i).C_ENode.A_Top.B_i = .B_Fi
                        Exit For
                    End If
                End With
            Next
        Next

        'Tìm Các Thép bên Đỉnh
        For i = 1 To Span_Num
            'Vị Trí 1: theo phuong ngang
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 1 Then
                        ' VB evaluates And before Or. The test reads: the bar starts at or before
                        ' node i-1, and either it ends beyond node i-1, or it ends at node i-1
                        ' with end type 1. End type 1 therefore carries a top bar past its end
                        ' node into the start point of the next span. Example: E_SNode 0, G_ENode
                        ' 2, H_EType 1 fills the start points of spans 1, 2 and 3; with H_EType 2,
                        ' span 3's start stays zero.
                        If .E_SNode <= i - 1 And (.G_ENode > i - 1 Or .G_ENode = i - 1 And .H_EType = 1) Then
                            Rebar_List(i).A_SNode.A_Top.C_m = .C_Quantity
                            Rebar_List(i).A_SNode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Vị Trị 2
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 2 Then
                        ' Layer 2, and layer 3 below, use the same start-point test as layer 1 and
                        ' write E_k/F_t and G_k3/H_t3.
                        If .E_SNode <= i - 1 And (.G_ENode > i - 1 Or .G_ENode = i - 1 And .H_EType = 1) Then
                            Rebar_List(i).A_SNode.A_Top.E_k = .C_Quantity
                            Rebar_List(i).A_SNode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Vị Trị 3
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 3 Then
                        If .E_SNode <= i - 1 And (.G_ENode > i - 1 Or .G_ENode = i - 1 And .H_EType = 1) Then
                            Rebar_List(i).A_SNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(i).A_SNode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Vi Tri 1. thep ngang
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 1 Then
                        ' This is the mirror test for the end point of span i, which sits on node
                        ' i. The bar must reach node i, and it must either start before node i or
                        ' start at node i with start type 1. Start type 1 therefore carries a bar
                        ' back into the end of the span to the left of its start node. Example:
                        ' E_SNode 2 with F_SType 1 fills span 2's end point; with F_SType 2 it
                        ' does not.
                        If .G_ENode >= i And (.E_SNode < i Or .E_SNode = i And .F_SType = 1) Then
                            Rebar_List(i).C_ENode.A_Top.C_m = .C_Quantity
                            Rebar_List(i).C_ENode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 2 Then
                        If .G_ENode >= i And (.E_SNode < i Or .E_SNode = i And .F_SType = 1) Then
                            Rebar_List(i).C_ENode.A_Top.E_k = .C_Quantity
                            Rebar_List(i).C_ENode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 3 Then
                        If .G_ENode >= i And (.E_SNode < i Or .E_SNode = i And .F_SType = 1) Then
                            Rebar_List(i).C_ENode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(i).C_ENode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 1 Then
                        ' The middle point uses plain coverage with no end-type test, so it is
                        ' filled only for spans lying fully between the bar's two nodes.
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            Rebar_List(i).B_MNode.A_Top.C_m = .C_Quantity
                            Rebar_List(i).B_MNode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 2 Then
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            Rebar_List(i).B_MNode.A_Top.E_k = .C_Quantity
                            Rebar_List(i).B_MNode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    If .D_Loc = 3 Then
                        If .E_SNode <= i - 1 And .G_ENode >= i Then
                            Rebar_List(i).B_MNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(i).B_MNode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the four bar lists from Rebar_List, the reverse of Get_Rebar_List. Each rebuild
    ''' resets its own count before appending and reads only Rebar_List and Span_List.
    ''' </summary>
    Sub Get_Bar_List()
        Get_Bar_Main_Top_List()
        Get_Bar_Main_Bottom_List()
        Get_Bar_Add_Top_List()
        Get_Bar_Add_Bottom_List()
    End Sub
    ''' <summary>
    ''' Cuts the beam into stretches over which one main top bar may continue. A stretch ends at
    ''' span j when span j+1 differs in E_BarCapacity_ID, in D_Dy, or in Dx by more than
    ''' SYS_Lech_Mep_Dam_Cho_Phep. Each stretch goes to Get_Bar_Main_Top_List_Ex, which appends
    ''' exactly one bar. A span whose start point has no main top bars is skipped on its own, but
    ''' spans after the first inside a stretch are not tested for this.
    ''' </summary>
    Sub Get_Bar_Main_Top_List()
        Dim i As Integer
        Dim tEnd As Integer
        i = 1
        Bar_Main_Top_Num = 0
        Do While i <= Span_Num
            If Rebar_List(i).A_SNode.A_Top.A_n = 0 Then
                i += 1
                ' The GoTo lands on the label just before Loop, so the While test runs again with
                ' the advanced index.
                GoTo Next_Loop
            End If

            ' The default end is the last span. The j < Span_Num guard stops the comparison at the
            ' final span, so a stretch that meets no change ends at Span_Num.
            tEnd = Span_Num
            For j = i To Span_Num
                If j < Span_Num Then 'Span+1 <= Span_Num
                    ' Example with 4 spans where only span 3 has another D_Dy. From i = 1,
                    ' comparing spans 2 and 3 sets tEnd = 2, so the first stretch is spans 1–2.
                    ' The next pass starts at span 3, finds no change, and runs to span 4.
                    If Span_List(j).E_BarCapacity_ID <> Span_List(j + 1).E_BarCapacity_ID _
                        Or Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j + 1).B_Section.C_Dx) > SYS_Lech_Mep_Dam_Cho_Phep _
                        Then
                        tEnd = j
                        Exit For
                    Else
                        If Span_List(j).B_Section.D_Dy <> Span_List(j + 1).B_Section.D_Dy Then
                            tEnd = j
                            Exit For
                        End If
                    End If
                End If
            Next
            Get_Bar_Main_Top_List_Ex(i, tEnd)
            ' The next stretch starts right after this one, so stretches never overlap and every
            ' span is visited once.
            i = tEnd + 1

Next_Loop:
        Loop
    End Sub
    ''' <summary>
    ''' Builds one main top bar over spans sID to eID, taking its data from the start point of span
    ''' sID. tR stays True only under two conditions: the layer-1 diameter there equals the main
    ''' diameter, and the layer-1 count at the start, middle and end of every span in the stretch
    ''' equals the count at the stretch's start. In that case the layer-1 count is added to the main
    ''' count. Example: A_n 2, B_i 16, D_j 16 and C_m 1 at every point give 3; a single point with
    ''' C_m 0 gives 2.
    ''' </summary>
    Sub Get_Bar_Main_Top_List_Ex(ByVal sID As Object, ByVal eID As Object)
        With Rebar_List(sID).A_SNode.A_Top
            Dim tR As Boolean
            tR = True
            If .B_i <> .D_j Then
                tR = False
            End If

            For i = sID To eID
                With Rebar_List(i).A_SNode.A_Top
                    If .C_m <> Rebar_List(sID).A_SNode.A_Top.C_m Then
                        tR = False
                    End If
                End With

                With Rebar_List(i).B_MNode.A_Top
                    If .C_m <> Rebar_List(sID).A_SNode.A_Top.C_m Then
                        tR = False
                    End If
                End With

                With Rebar_List(i).C_ENode.A_Top
                    If .C_m <> Rebar_List(sID).A_SNode.A_Top.C_m Then
                        tR = False
                    End If
                End With
            Next
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .B_Fi = Rebar_List(sID).A_SNode.A_Top.B_i
                If tR Then
                    ' When tR is True the layer-1 count is folded into the main count. When C_m is
                    ' 0 throughout, the sum equals A_n, so the result is the same as the Else
                    ' branch.
                    .C_Quantity = Rebar_List(sID).A_SNode.A_Top.A_n + Rebar_List(sID).A_SNode.A_Top.C_m
                Else
                    .C_Quantity = Rebar_List(sID).A_SNode.A_Top.A_n
                End If
                ' Span sID starts at node sID-1, hence the minus one. The bar ends on span eID's
                ' right node, which is eID.
                .D_SNode = sID - 1
                .E_ENode = eID
            End With
        End With
    End Sub
    ''' <summary>
    ''' Same stretch search as the main top version. The level test uses D_Dy minus B_H instead of
    ''' D_Dy, and a span is skipped when its bottom start point has no main bars.
    ''' </summary>
    Sub Get_Bar_Main_Bottom_List()
        Dim tEnd As Integer
        Bar_Main_Bottom_Num = 0
        Dim i As Integer
        i = 1
        Do While i <= Span_Num
            If Rebar_List(i).A_SNode.B_Bottom.A_n = 0 Then
                i += 1
                GoTo Next_Loop
            End If

            tEnd = Span_Num
            For j = i To Span_Num
                If j < Span_Num Then
                    If Span_List(j).E_BarCapacity_ID <> Span_List(j + 1).E_BarCapacity_ID _
                        Or Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j + 1).B_Section.C_Dx) > SYS_Lech_Mep_Dam_Cho_Phep _
                        Then
                        tEnd = j
                        Exit For
                    Else
                        'Có Giai Đoạn Dam: Vị Trị Đáy Khác Nhau
                        If Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H <> Span_List(j + 1).B_Section.D_Dy - Span_List(j + 1).B_Section.B_H Then
                            tEnd = j
                            Exit For
                        End If
                    End If
                End If
            Next
            Get_Bar_Main_Bottom_List_Ex(i, tEnd)
            i = tEnd + 1

Next_Loop:
        Loop
    End Sub
    ''' <summary>
    ''' Same merge rule as Get_Bar_Main_Top_List_Ex, applied to the bottom slots: continuous layer-1
    ''' bottom bars with the main diameter add to the main count.
    ''' </summary>
    Sub Get_Bar_Main_Bottom_List_Ex(ByVal sID As Integer, ByVal eID As Integer)
        With Rebar_List(sID).A_SNode.B_Bottom
            Dim tR As Boolean
            tR = True
            If .B_i <> .D_j Then
                tR = False
            End If

            For i = sID To eID
                With Rebar_List(i).A_SNode.B_Bottom
                    If .C_m <> Rebar_List(sID).A_SNode.B_Bottom.C_m Then
                        tR = False
                    End If
                End With

                With Rebar_List(i).B_MNode.B_Bottom
                    If .C_m <> Rebar_List(sID).A_SNode.B_Bottom.C_m Then
                        tR = False
                    End If
                End With

                With Rebar_List(i).C_ENode.B_Bottom
                    If .C_m <> Rebar_List(sID).A_SNode.B_Bottom.C_m Then
                        tR = False
                    End If
                End With
            Next
            Bar_Main_Bottom_Num += 1
            With Bar_Main_Bottom_List(Bar_Main_Bottom_Num)
                .B_Fi = Rebar_List(sID).A_SNode.B_Bottom.B_i
                If tR Then
                    .C_Quantity = Rebar_List(sID).A_SNode.B_Bottom.A_n + Rebar_List(sID).A_SNode.B_Bottom.C_m
                Else
                    .C_Quantity = Rebar_List(sID).A_SNode.B_Bottom.A_n
                End If
                .D_SNode = sID - 1
                .E_ENode = eID
            End With

        End With
    End Sub
    ''' <summary>
    ''' Stretches here split on section width A_B rather than on E_BarCapacity_ID, together with the
    ''' Dx tolerance and D_Dy. No span is skipped, so every stretch goes to Get_Bar_Add_Top_List_Ex,
    ''' which may add zero, one or several bars.
    ''' </summary>
    Sub Get_Bar_Add_Top_List()
        Dim i As Integer
        Dim tEnd As Integer
        Bar_Add_Top_Num = 0
        i = 1
        Do While i <= Span_Num
            tEnd = Span_Num
            For j = i To Span_Num
                If j < Span_Num Then 'Span+1 <= Span_Num
                    If Span_List(j).B_Section.A_B <> Span_List(j + 1).B_Section.A_B Or Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j + 1).B_Section.C_Dx) > SYS_Lech_Mep_Dam_Cho_Phep _
                    Then
                        tEnd = j
                        Exit For
                    Else
                        If Span_List(j).B_Section.D_Dy <> Span_List(j + 1).B_Section.D_Dy Then
                            tEnd = j
                            Exit For
                        End If
                    End If
                End If
            Next
            Get_Bar_Add_Top_List_Ex(i, tEnd)
            i = tEnd + 1
        Loop

    End Sub
    ''' <summary>
    ''' Rebuilds layer-1 and layer-2 additional top bars for one stretch. i walks node positions,
    ''' starting at the node before span sID. At each step, the next span after i whose middle point
    ''' holds no bars of the layer becomes tEnd. A bar is added from node i to node tEnd-1 when
    ''' either point beside node i holds bars. End types come from the node points: a neighbouring
    ''' point that holds bars gives type 1, an empty one gives type 2, matching the tests in
    ''' Get_Rebar_List.
    ''' </summary>
    Sub Get_Bar_Add_Top_List_Ex(ByVal sID As Integer, ByVal eID As Integer)
        Dim i As Integer
        Dim tEnd As Integer
        With Rebar_List(sID).A_SNode.A_Top
            'Vị Trị 1 : Theo Phương Ngang
            i = sID - 1
            tEnd = eID
            ' Example: a stretch of spans 1–3 with layer-1 middles 2, 0, 2; span 1 start 2, span 2
            ' start 2, span 2 end 0, span 3 start 0 and span 3 end 2. The first pass (i = 0) finds
            ' the gap at span 2, adds node 0 to node 1 with types 2 and 1, and moves to i = 2. The
            ' second pass finds no later gap; span 3's end holds bars, so it adds node 2 to node 3
            ' with types 2 and 2.
            Do While i <= eID
                Dim Loop_B As Boolean
                ' A Dim without an initializer inside a loop body is not reset on each pass in VB.
                ' This explicit assignment is what clears the previous pass's result.
                Loop_B = False
                ' tEnd changes only when a gap is found. Every path taken when no gap is found
                ' either leaves the loop or jumps past i = tEnd, so an old tEnd is never used.
                For j = i + 1 To eID
                    If Rebar_List(j).B_MNode.A_Top.C_m = 0 Then
                        tEnd = j
                        Loop_B = True
                        Exit For
                    End If
                Next

                ' If the first pass finds no empty middle, layer 1 runs unbroken over the whole
                ' stretch, and no separate layer-1 bar is added here.
                If i = sID - 1 And Loop_B = False Then
                    Exit Do
                End If
                ' First pass: a bar leaving the stretch's start node exists only if span sID's
                ' start point holds bars. It gets start type 2 and ends at node tEnd-1, with end
                ' type 1 when span tEnd's start point also holds bars.
                If i = sID - 1 Then 'KHOI TAO
                    'Di tu Start ra
                    If Rebar_List(i + 1).A_SNode.A_Top.C_m = 0 Then
                        i = tEnd
                    Else
                        ' tBar is declared inside the loop, so setting it to Nothing clears fields
                        ' left over from an earlier pass. Fields left unset stay at their
                        ' defaults.
                        Dim tBar As Bar_Add_Info
                        tBar = Nothing
                        tBar.B_Fi = Rebar_List(i + 1).A_SNode.A_Top.D_j
                        tBar.C_Quantity = Rebar_List(i + 1).A_SNode.A_Top.C_m
                        tBar.D_Loc = 1
                        tBar.E_SNode = i
                        tBar.F_SType = 2
                        tBar.G_ENode = tEnd - 1
                        If Rebar_List(tEnd).A_SNode.A_Top.C_m = 0 Then
                            tBar.H_EType = 2
                        Else
                            tBar.H_EType = 1
                        End If
                        Bar_Add_Top_Num += 1
                        Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                    End If
                Else

                    ' No later gap from a node past the start. Either nothing remains up to the
                    ' stretch's end, or one final bar runs from node i to eID with end type 2 and
                    ' a start type read from span i's end point. Setting i past eID ends the loop.
                    ' The GoTo skips i = tEnd, which would otherwise move i back.
                    If Loop_B = False Then
                        If Rebar_List(eID).C_ENode.A_Top.C_m = 0 Then
                            'Di Tu Start ra Den Cuoi khong tim duoc Thep
                            i = eID + 1
                        Else
                            Dim tBar As Bar_Add_Info
                            tBar = Nothing
                            tBar.B_Fi = Rebar_List(eID).C_ENode.A_Top.D_j
                            tBar.C_Quantity = Rebar_List(eID).C_ENode.A_Top.C_m
                            tBar.D_Loc = 1
                            tBar.G_ENode = eID
                            tBar.H_EType = 2
                            tBar.E_SNode = i
                            If Rebar_List(i).C_ENode.A_Top.C_m = 0 Then
                                tBar.F_SType = 2
                            Else
                                tBar.F_SType = 1
                            End If
                            Bar_Add_Top_Num += 1
                            Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                            i = eID + 1
                        End If
                        GoTo Next_Loop
                    End If

                    ' Between two gaps: when both points beside node i are empty there is nothing
                    ' to add. Otherwise the count and diameter come from span i's end point if it
                    ' holds bars, and from span i+1's start point if not, and the bar runs to node
                    ' tEnd-1.
                    If Rebar_List(i).C_ENode.A_Top.C_m = 0 And Rebar_List(i + 1).A_SNode.A_Top.C_m = 0 Then
                        i = tEnd
                    Else
                        Dim tBar As Bar_Add_Info
                        tBar = Nothing
                        If Rebar_List(i).C_ENode.A_Top.C_m <> 0 Then
                            tBar.B_Fi = Rebar_List(i).C_ENode.A_Top.D_j
                            tBar.C_Quantity = Rebar_List(i).C_ENode.A_Top.C_m
                        Else
                            tBar.B_Fi = Rebar_List(i + 1).A_SNode.A_Top.D_j
                            tBar.C_Quantity = Rebar_List(i + 1).A_SNode.A_Top.C_m
                        End If
                        tBar.D_Loc = 1
                        tBar.E_SNode = i
                        tBar.G_ENode = tEnd - 1
                        ' Start type 1 is set only when span i's end point holds bars, matching
                        ' the rule in Get_Rebar_List that start type 1 fills the end of the span
                        ' to the left of the start node.
                        If Rebar_List(i).C_ENode.A_Top.C_m = 0 Then
                            tBar.F_SType = 2
                        Else
                            tBar.F_SType = 1
                        End If
                        If Rebar_List(tEnd).A_SNode.A_Top.C_m = 0 Then
                            tBar.H_EType = 2
                        Else
                            tBar.H_EType = 1
                        End If
                        Bar_Add_Top_Num += 1
                        Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                    End If

                End If
                ' The next pass starts at the gap span's index, which is then used as a node
                ' number. That node is the right end of the gap span, where the next bar may
                ' begin.
                i = tEnd
Next_Loop:
            Loop
        End With

        'Vị Trí 2
        With Rebar_List(sID).A_SNode.A_Top
            i = sID - 1
            tEnd = eID
            Do While i <= eID
                ' Reset for the same reason as in the layer-1 loop: the Dim does not clear the
                ' value on each pass.
                Dim Loop_B As Boolean
                Loop_B = False
                For j = i + 1 To eID
                    If Rebar_List(j).B_MNode.A_Top.E_k = 0 Then
                        tEnd = j
                        Loop_B = True
                        Exit For
                    End If
                Next

                If i = sID - 1 And Loop_B = False Then
                    Exit Do
                End If
                If i = sID - 1 Then 'KHOI TAO
                    'Di tu Start ra
                    If Rebar_List(i + 1).A_SNode.A_Top.E_k = 0 Then
                        i = tEnd
                    Else
                        Dim tBar As Bar_Add_Info
                        tBar = Nothing
                        tBar.B_Fi = Rebar_List(i + 1).A_SNode.A_Top.F_t
                        tBar.C_Quantity = Rebar_List(i + 1).A_SNode.A_Top.E_k
                        tBar.D_Loc = 2
                        tBar.E_SNode = i
                        tBar.F_SType = 2
                        tBar.G_ENode = tEnd - 1
                        If Rebar_List(tEnd).A_SNode.A_Top.E_k = 0 Then
                            tBar.H_EType = 2
                        Else
                            tBar.H_EType = 1
                        End If
                        Bar_Add_Top_Num += 1
                        Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                    End If
                Else

                    If Loop_B = False Then
                        If Rebar_List(eID).C_ENode.A_Top.E_k = 0 Then
                            'Di Tu Start ra Den Cuoi khong tim duoc Thep
                            i = eID + 1
                        Else
                            Dim tBar As Bar_Add_Info
                            tBar = Nothing
                            tBar.B_Fi = Rebar_List(eID).C_ENode.A_Top.F_t
                            tBar.C_Quantity = Rebar_List(eID).C_ENode.A_Top.E_k
                            tBar.D_Loc = 2
                            tBar.G_ENode = eID
                            tBar.H_EType = 2
                            tBar.E_SNode = i
                            If Rebar_List(i).C_ENode.A_Top.E_k = 0 Then
                                tBar.F_SType = 2
                            Else
                                tBar.F_SType = 1
                            End If
                            Bar_Add_Top_Num += 1
                            Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                            i = eID + 1
                        End If
                        GoTo Next_Loop2
                    End If

                    If Rebar_List(i).C_ENode.A_Top.E_k = 0 And Rebar_List(i + 1).A_SNode.A_Top.E_k = 0 Then
                        i = tEnd
                    Else
                        Dim tBar As Bar_Add_Info
                        tBar = Nothing
                        If Rebar_List(i).C_ENode.A_Top.E_k <> 0 Then
                            tBar.B_Fi = Rebar_List(i).C_ENode.A_Top.F_t
                            tBar.C_Quantity = Rebar_List(i).C_ENode.A_Top.E_k
                        Else
                            tBar.B_Fi = Rebar_List(i + 1).A_SNode.A_Top.F_t
                            tBar.C_Quantity = Rebar_List(i + 1).A_SNode.A_Top.E_k
                        End If
                        tBar.D_Loc = 2
                        tBar.E_SNode = i
                        tBar.G_ENode = tEnd - 1
                        If Rebar_List(i).C_ENode.A_Top.E_k = 0 Then
                            tBar.F_SType = 2
                        Else
                            tBar.F_SType = 1
                        End If
                        If Rebar_List(tEnd).A_SNode.A_Top.E_k = 0 Then
                            tBar.H_EType = 2
                        Else
                            tBar.H_EType = 1
                        End If
                        Bar_Add_Top_Num += 1
                        Bar_Add_Top_List(Bar_Add_Top_Num) = tBar
                    End If

                End If
                i = tEnd
Next_Loop2:
            Loop
        End With
    End Sub
    ''' <summary>
    ''' Stretches split on width A_B, on Dx beyond SYS_Lech_Mep_Dam_Cho_Phep, and on the value D_Dy
    ''' minus B_H. Each stretch is passed whole to Get_Bar_Add_Bottom_List_Ex.
    ''' </summary>
    Sub Get_Bar_Add_Bottom_List()
        Dim i As Integer
        Dim tEnd As Integer
        Bar_Add_Bottom_Num = 0
        i = 1
        Do While i <= Span_Num
            tEnd = Span_Num
            For j = i To Span_Num
                If j < Span_Num Then 'Span+1 <= Span_Num
                    If Span_List(j).B_Section.A_B <> Span_List(j + 1).B_Section.A_B Or Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j + 1).B_Section.C_Dx) > SYS_Lech_Mep_Dam_Cho_Phep _
                    Then
                        tEnd = j
                        Exit For
                    Else
                        'Có Giai Đoạn Dam: Vị Trị Đáy Khác Nhau
                        If Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H <> Span_List(j + 1).B_Section.D_Dy - Span_List(j + 1).B_Section.B_H Then
                            tEnd = j
                            Exit For
                        End If
                    End If
                End If
            Next
            Get_Bar_Add_Bottom_List_Ex(i, tEnd)
            i = tEnd + 1
        Loop
    End Sub
    ''' <summary>
    ''' Rebuilds layer-1, layer-2 and layer-3 additional bottom bars for spans sID to eID. Here i is
    ''' a span index, and a bar runs from node i-1 to tEnd, the last span of an unbroken run. Layer
    ''' 1 looks for the break at a middle point and sets no end types. Layers 2 and 3 break where a
    ''' later span's start point is empty, and set end type 2 or 3 depending on whether the bar's
    ''' outer node points hold bars.
    ''' </summary>
    Sub Get_Bar_Add_Bottom_List_Ex(ByVal sID As Integer, ByVal eID As Integer)

        'Vị Trí 1
        Dim i As Integer
        Dim tEnd As Integer

        i = sID
        tEnd = eID

        Do While i <= eID
            ' Spans whose middle has no layer-1 bars are stepped over one at a time until a run
            ' begins.
            If Rebar_List(i).B_MNode.B_Bottom.C_m = 0 Then
                i += 1
                GoTo Next_Loop
            End If

            Dim Loop_B As Boolean
            Loop_B = False
            For j = i + 1 To eID
                If Rebar_List(j).B_MNode.B_Bottom.C_m = 0 Then
                    ' tEnd is the last span before the empty one, so the bar built from it ends on
                    ' node tEnd.
                    tEnd = j - 1
                    Loop_B = True
                    Exit For
                End If
            Next

            ' A layer-1 run that starts at the stretch's first span and reaches its last span
            ' produces no separate bar.
            If i = sID And Loop_B = False Then
                i = eID + 1
            Else

                ' A run that begins at a later span and reaches the stretch's end becomes one bar
                ' from node i-1 to eID, and the loop ends.
                If Loop_B = False Then
                    'Di tu Start ra Cuoi Voi Muc thep i

                    If Rebar_List(i).B_MNode.B_Bottom.C_m = 0 Then
                        i = eID + 1
                        GoTo Next_Loop
                    Else
                        Dim tBar As Bar_Add_Info
                        tBar = Nothing
                        tBar.B_Fi = Rebar_List(i).B_MNode.B_Bottom.D_j
                        tBar.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.C_m
                        tBar.D_Loc = 1
                        tBar.E_SNode = i - 1
                        tBar.G_ENode = eID
                        Bar_Add_Bottom_Num += 1
                        Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar
                        i = eID + 1
                        GoTo Next_Loop
                    End If
                End If

                ' A run that ends before a gap: span tEnd+1 is known to have an empty middle, so
                ' the next pass starts at tEnd+2. Example: middles 0, 2, 2, 0, 2 over spans 1–5
                ' give a bar from node 1 to node 3. Then i = 5 has no later span to test, which
                ' gives a bar from node 4 to node 5.
                Dim tBar2 As Bar_Add_Info
                tBar2 = Nothing
                tBar2.B_Fi = Rebar_List(i).B_MNode.B_Bottom.D_j
                tBar2.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.C_m
                tBar2.D_Loc = 1
                tBar2.E_SNode = i - 1
                tBar2.G_ENode = tEnd
                Bar_Add_Bottom_Num += 1
                Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar2
                i = tEnd + 2

            End If

Next_Loop:
        Loop

        'Vị Trí 2
        i = sID
        tEnd = eID

        Do While i <= eID
            ' Layer 2 starts a run at a span whose middle holds bars.
            If Rebar_List(i).B_MNode.B_Bottom.E_k = 0 Then
                i += 1
                GoTo Next_Loop2
            End If

            Dim Loop_B As Boolean
            Loop_B = False
            For j = i + 1 To eID
                ' The break is the first later span whose start point is empty. Get_Rebar_List
                ' fills a start point whenever a layer-2 bar passes through the node before it, so
                ' an empty start marks a node that no bar crosses.
                If Rebar_List(j).A_SNode.B_Bottom.E_k = 0 Then
                    tEnd = j - 1
                    Loop_B = True
                    Exit For
                End If
            Next

            If Loop_B = False Then
                'Di tu Start ra Cuoi Voi Muc thep i
                If Rebar_List(i).B_MNode.B_Bottom.E_k = 0 Then
                    i = eID + 1
                    GoTo Next_Loop2
                Else
                    Dim tBar As Bar_Add_Info
                    tBar = Nothing
                    tBar.B_Fi = Rebar_List(i).B_MNode.B_Bottom.F_t
                    tBar.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.E_k
                    tBar.D_Loc = 2
                    tBar.E_SNode = i - 1
                    ' Start type 2 when the first span's start point holds bars, otherwise 3.
                    ' Get_Rebar_List writes a node point only for type 2, so expanding the rebuilt
                    ' bar gives back the same point.
                    If Rebar_List(i).A_SNode.B_Bottom.E_k <> 0 Then
                        tBar.F_SType = 2
                    Else
                        tBar.F_SType = 3
                    End If
                    tBar.G_ENode = eID
                    ' The end type follows the same rule, read from the end point of the run's
                    ' last span.
                    If Rebar_List(eID).C_ENode.B_Bottom.E_k <> 0 Then
                        tBar.H_EType = 2
                    Else
                        tBar.H_EType = 3
                    End If

                    Bar_Add_Bottom_Num += 1
                    Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar
                    i = eID + 1
                    GoTo Next_Loop2
                End If
            End If

            ' Example: span 1 has middle 2 and start 0, span 2 has start 2 and end 2, span 3 has
            ' start 0. From i = 1 the search stops at span 3, so tEnd = 2, giving a bar from node
            ' 0 to node 2 with start type 3 and end type 2.
            Dim tBar2 As Bar_Add_Info
            tBar2 = Nothing
            tBar2.B_Fi = Rebar_List(i).B_MNode.B_Bottom.F_t
            tBar2.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.E_k
            tBar2.D_Loc = 2
            tBar2.E_SNode = i - 1
            If Rebar_List(i).A_SNode.B_Bottom.E_k <> 0 Then
                tBar2.F_SType = 2
            Else
                tBar2.F_SType = 3
            End If
            tBar2.G_ENode = tEnd
            If Rebar_List(tEnd).C_ENode.B_Bottom.E_k <> 0 Then
                tBar2.H_EType = 2
            Else
                tBar2.H_EType = 3
            End If

            Bar_Add_Bottom_Num += 1
            Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar2
            ' Unlike layer 1, the next pass starts right after the run, and the span with the
            ' empty start is tested again for a middle that holds bars.
            i = tEnd + 1

Next_Loop2:

        Loop

        'Vị Trí 3
        i = sID
        tEnd = eID

        Do While i <= eID
            ' Layer 3 repeats the layer-2 walk using G_k3 and H_t3, with its own label Next_Loop3.
            If Rebar_List(i).B_MNode.B_Bottom.G_k3 = 0 Then
                i += 1
                GoTo Next_Loop3
            End If

            Dim Loop_B As Boolean
            Loop_B = False
            For j = i + 1 To eID
                If Rebar_List(j).A_SNode.B_Bottom.G_k3 = 0 Then
                    tEnd = j - 1
                    Loop_B = True
                    Exit For
                End If
            Next

            If Loop_B = False Then
                'Di tu Start ra Cuoi Voi Muc thep i
                If Rebar_List(i).B_MNode.B_Bottom.G_k3 = 0 Then
                    i = eID + 1
                    GoTo Next_Loop3
                Else
                    Dim tBar As Bar_Add_Info
                    tBar = Nothing
                    tBar.B_Fi = Rebar_List(i).B_MNode.B_Bottom.H_t3
                    tBar.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.G_k3
                    tBar.D_Loc = 3
                    tBar.E_SNode = i - 1
                    If Rebar_List(i).A_SNode.B_Bottom.G_k3 <> 0 Then
                        tBar.F_SType = 2
                    Else
                        tBar.F_SType = 3
                    End If
                    tBar.G_ENode = eID
                    If Rebar_List(eID).C_ENode.B_Bottom.G_k3 <> 0 Then
                        tBar.H_EType = 2
                    Else
                        tBar.H_EType = 3
                    End If
                    Bar_Add_Bottom_Num += 1
                    Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar
                    i = eID + 1
                    GoTo Next_Loop3
                End If
            End If

            Dim tBar2 As Bar_Add_Info
            tBar2 = Nothing
            tBar2.B_Fi = Rebar_List(i).B_MNode.B_Bottom.H_t3
            tBar2.C_Quantity = Rebar_List(i).B_MNode.B_Bottom.G_k3
            tBar2.D_Loc = 3
            tBar2.E_SNode = i - 1
            If Rebar_List(i).A_SNode.B_Bottom.G_k3 <> 0 Then
                tBar2.F_SType = 2
            Else
                tBar2.F_SType = 3
            End If

            tBar2.G_ENode = tEnd
            If Rebar_List(tEnd).C_ENode.B_Bottom.G_k3 <> 0 Then
                tBar2.H_EType = 2
            Else
                tBar2.H_EType = 3
            End If
            Bar_Add_Bottom_Num += 1
            Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = tBar2
            i = tEnd + 1

Next_Loop3:

        Loop
    End Sub
    ''' <summary>
    ''' Returns the bar-count table for one capacity case. A_Capacity is compared in this module
    ''' with main counts and with main-plus-layer-1 sums. Each ArrayList holds the quantities that
    ''' can be offered for one bar group. The additional-bar lists begin with 0, and the quantity
    ''' routines that read them start at index 1, so 0 is not offered there. An ID outside 0 to 9
    ''' matches no Case and returns A_Capacity 0 with six empty lists.
    ''' </summary>
    Function Bar_Capacity(ByVal BarCapacity_ID As Integer) As Bar_Capacity_Info
        Dim tR As Bar_Capacity_Info
        tR = Nothing
        ' Each call creates new lists, so changes a caller makes to a returned table do not carry
        ' into the next call.
        tR.B_Main_Bottom_Quantity = New ArrayList
        tR.C_Add_Bottom_Loc1_Quantity = New ArrayList
        tR.D_Add_Bottom_Loc2_Quantity = New ArrayList
        tR.E_Main_Top_Quantity = New ArrayList()
        tR.F_Add_Top_Loc1_Quantity = New ArrayList()
        tR.G_Add_Top_Loc2_Quantity = New ArrayList()

        ' Example: case 2 gives A_Capacity 4, main bottom options 2 and 4, layer-1 bottom options
        ' 0 and 2, and layer-2 bottom options 0, 2 and 4.
        Select Case BarCapacity_ID
            Case 0
                tR.A_Capacity = 2
                tR.B_Main_Bottom_Quantity.Add(1)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(1)
                tR.E_Main_Top_Quantity.Add(1)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(1)

            Case 1
                tR.A_Capacity = 3
                tR.B_Main_Bottom_Quantity.Add(2)
                tR.B_Main_Bottom_Quantity.Add(3)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(1)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(3)
                tR.E_Main_Top_Quantity.Add(2)
                tR.E_Main_Top_Quantity.Add(3)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(1)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(3)

            Case 2
                tR.A_Capacity = 4
                tR.B_Main_Bottom_Quantity.Add(2)
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(2)
                tR.E_Main_Top_Quantity.Add(4)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)

            Case 3
                tR.A_Capacity = 4 'Chua Chac Chan
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(2)
                tR.E_Main_Top_Quantity.Add(4)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
            Case 4
                tR.A_Capacity = 5
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.B_Main_Bottom_Quantity.Add(5)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(1)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.D_Add_Bottom_Loc2_Quantity.Add(5)
                tR.E_Main_Top_Quantity.Add(2)
                tR.E_Main_Top_Quantity.Add(5)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(3)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
                tR.G_Add_Top_Loc2_Quantity.Add(5)
            Case 5
                tR.A_Capacity = 5

                tR.B_Main_Bottom_Quantity.Add(3)
                tR.B_Main_Bottom_Quantity.Add(5)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(3)
                tR.D_Add_Bottom_Loc2_Quantity.Add(5)
                tR.E_Main_Top_Quantity.Add(3)
                tR.E_Main_Top_Quantity.Add(5)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(3)
                tR.G_Add_Top_Loc2_Quantity.Add(5)

            Case 6
                tR.A_Capacity = 6
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.B_Main_Bottom_Quantity.Add(6)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.D_Add_Bottom_Loc2_Quantity.Add(6)
                tR.E_Main_Top_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(6)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
                tR.G_Add_Top_Loc2_Quantity.Add(6)
            Case 7
                tR.A_Capacity = 7
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.B_Main_Bottom_Quantity.Add(7)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(3)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.D_Add_Bottom_Loc2_Quantity.Add(7)
                tR.E_Main_Top_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(7)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(3)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
                tR.G_Add_Top_Loc2_Quantity.Add(7)

            Case 8
                tR.A_Capacity = 9
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.B_Main_Bottom_Quantity.Add(9)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(5)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.D_Add_Bottom_Loc2_Quantity.Add(9)
                tR.E_Main_Top_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(9)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(5)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
                tR.G_Add_Top_Loc2_Quantity.Add(9)
            Case 9
                tR.A_Capacity = 10
                tR.B_Main_Bottom_Quantity.Add(4)
                tR.B_Main_Bottom_Quantity.Add(10)
                tR.C_Add_Bottom_Loc1_Quantity.Add(0)
                tR.C_Add_Bottom_Loc1_Quantity.Add(6)
                tR.D_Add_Bottom_Loc2_Quantity.Add(0)
                tR.D_Add_Bottom_Loc2_Quantity.Add(2)
                tR.D_Add_Bottom_Loc2_Quantity.Add(4)
                tR.D_Add_Bottom_Loc2_Quantity.Add(10)
                tR.E_Main_Top_Quantity.Add(4)
                tR.E_Main_Top_Quantity.Add(10)
                tR.F_Add_Top_Loc1_Quantity.Add(0)
                tR.F_Add_Top_Loc1_Quantity.Add(6)
                tR.G_Add_Top_Loc2_Quantity.Add(0)
                tR.G_Add_Top_Loc2_Quantity.Add(2)
                tR.G_Add_Top_Loc2_Quantity.Add(4)
                tR.G_Add_Top_Loc2_Quantity.Add(10)
        End Select
        Return tR
    End Function
    ''' <summary>
    ''' Maps a width B to a capacity case using Config_Bar_Capacity_List from index 1. A B below the
    ''' first entry's A_B gives case 0. Otherwise the scan returns at the first entry from index 2
    ''' whose A_B is greater than B, and gives the case of the entry before it. Example with entries
    ''' 200→1, 250→2, 300→3: B 220 gets case 1, B 350 passes the whole loop and gets case 3, and B
    ''' 150 gets 0.
    ''' </summary>
    Function Return_BarCapacity_ID_by_B(ByVal B As Decimal) As Integer
        Dim tR As Integer
        If B < Config_Bar_Capacity_List(1).A_B Then
            tR = 0
        Else
            For i = 2 To Config_Bar_Capacity_Num
                If B < Config_Bar_Capacity_List(i).A_B Then
                    ' Returning here stops at the first entry above B. With entries in ascending
                    ' A_B order, that is the last entry whose A_B is at most B.
                    tR = Config_Bar_Capacity_List(i - 1).B_Bar_Capacity_Case
                    Return tR
                End If
            Next
            ' Reached when no entry from index 2 onward is above B. This includes a one-entry
            ' list, where the loop does not run.
            If B >= Config_Bar_Capacity_List(Config_Bar_Capacity_Num).A_B Then
                tR = Config_Bar_Capacity_List(Config_Bar_Capacity_Num).B_Bar_Capacity_Case
            End If
        End If

        Return tR
    End Function
    ''' <summary>
    ''' Copies span SpanID's length and section into the geometry boxes, with SYS_Load_File_Status
    ''' True while it does so. It then puts focus on the length box with its text selected.
    ''' </summary>
    Sub Return_Span_Info(ByVal SpanID As Integer)
        SYS_Load_File_Status = True
        With frmBeam_Full
            .txtSPAN_Quantity.Text = Span_Num
            .txtSPAN_L.Text = Span_List(SpanID).A_Lenght
            .txtSPAN_H.Text = Span_List(SpanID).B_Section.B_H
            .txtSPAN_B.Text = Span_List(SpanID).B_Section.A_B
            .txtSPAN_Dx.Text = Span_List(SpanID).B_Section.C_Dx
            .txtSPAN_Dy.Text = Span_List(SpanID).B_Section.D_Dy
            .txtSPAN_L.Focus()
            .txtSPAN_L.SelectAll()
        End With
        SYS_Load_File_Status = False
    End Sub
    Sub Return_Slab_Info(ByVal SpanID As Integer)
        SYS_Load_File_Status = True
        With frmBeam_Full
            ' The layout index comes from the two A_Enable flags: 0 for both sides, 3 for neither,
            ' 1 for left only, 2 for right only. Hf and Cf are written only for enabled sides. The
            ' boxes of a disabled side keep their earlier text and are hidden by the visibility
            ' lines below.
            If Span_List(SpanID).C_Slab.A_Left.A_Enable = True And Span_List(SpanID).C_Slab.B_Right.A_Enable = True Then
                .cboSLAB_Type.SelectedIndex = 0
                .picSLAB_Type.Image = My.Resources.SLAB_T1
                .txtSLAB_Hf1.Text = Span_List(SpanID).C_Slab.A_Left.B_Hf
                .txtSLAB_Cf1.Text = Span_List(SpanID).C_Slab.A_Left.C_Cf

                .txtSLAB_Hf2.Text = Span_List(SpanID).C_Slab.B_Right.B_Hf
                .txtSLAB_Cf2.Text = Span_List(SpanID).C_Slab.B_Right.C_Cf
            ElseIf Span_List(SpanID).C_Slab.A_Left.A_Enable = False And Span_List(SpanID).C_Slab.B_Right.A_Enable = False Then

                .cboSLAB_Type.SelectedIndex = 3
                .picSLAB_Type.Image = My.Resources.SLAB_T4

            ElseIf Span_List(SpanID).C_Slab.A_Left.A_Enable = True Then
                .cboSLAB_Type.SelectedIndex = 1
                .picSLAB_Type.Image = My.Resources.SLAB_T2
                .txtSLAB_Hf1.Text = Span_List(SpanID).C_Slab.A_Left.B_Hf
                .txtSLAB_Cf1.Text = Span_List(SpanID).C_Slab.A_Left.C_Cf
            Else ' Then trai False,phai True
                .cboSLAB_Type.SelectedIndex = 2
                .picSLAB_Type.Image = My.Resources.SLAB_T3
                .txtSLAB_Hf2.Text = Span_List(SpanID).C_Slab.B_Right.B_Hf
                .txtSLAB_Cf2.Text = Span_List(SpanID).C_Slab.B_Right.C_Cf
            End If
            ' Visibility follows the enable flags directly, so these lines run after every branch.
            .txtSLAB_Cf1.Visible = Span_List(SpanID).C_Slab.A_Left.A_Enable
            .txtSLAB_Hf1.Visible = Span_List(SpanID).C_Slab.A_Left.A_Enable

            .txtSLAB_Cf2.Visible = Span_List(SpanID).C_Slab.B_Right.A_Enable
            .txtSLAB_Hf2.Visible = Span_List(SpanID).C_Slab.B_Right.A_Enable
        End With


        SYS_Load_File_Status = False
    End Sub
    Sub Return_Support_Info(ByVal SupportID As Integer)
        Dim SupportType As Integer
        ' The type is read before the flag is raised. The flag then covers the combo selection and
        ' every field written below.
        SupportType = Support_List(SupportID).A_Type
        SYS_Load_File_Status = True
        ' The type combo is matched by the display name returned for the ID, not by index.
        Form_Select_Combo_by_Item(frmBeam_Full.cboSUP_Type, Return_Support_Name_by_ID(SupportType))

        ' Only the fields the type uses are written: Cx and Dx for types 1, 2 and 7; H as well for
        ' 3 and 4; and for 5 the typical-stirrup check and, when it is set, the count. Other types
        ' write no section field, so those boxes keep earlier values.
        Select Case SupportType
            Case 1, 2, 7
                frmBeam_Full.txtSUP_Cx.Text = Support_List(SupportID).B_Section.A_B
                frmBeam_Full.txtSUP_Dx.Text = Support_List(SupportID).B_Section.C_Dx
            Case 3, 4
                frmBeam_Full.txtSUP_Cx.Text = Support_List(SupportID).B_Section.A_B
                frmBeam_Full.txtSUP_Dx.Text = Support_List(SupportID).B_Section.C_Dx
                frmBeam_Full.txtSUP_H.Text = Support_List(SupportID).B_Section.B_H
            Case 5
                frmBeam_Full.txtSUP_Cx.Text = Support_List(SupportID).B_Section.A_B
                frmBeam_Full.txtSUP_Dx.Text = Support_List(SupportID).B_Section.C_Dx
                frmBeam_Full.txtSUP_H.Text = Support_List(SupportID).B_Section.B_H
                frmBeam_Full.chkSUP_HasTypical.Checked = Support_List(SupportID).D_Has_Stirrup_Typical
                If Support_List(SupportID).D_Has_Stirrup_Typical = True Then
                    frmBeam_Full.txtSUP_Stirrup_Num.Text = Support_List(SupportID).E_Stirrup_Typical_Num
                End If
        End Select
        ' The axis label is written trimmed when enabled and as an empty string otherwise. The
        ' prefix box is cleared in both cases.
        If Support_List(SupportID).C_Axis_Label.B_Enable = True Then
            frmBeam_Full.txtSUP_Axis_Label.Text = Support_List(SupportID).C_Axis_Label.A_Axis_Label.Trim
        Else
            frmBeam_Full.txtSUP_Axis_Label.Text = ""
        End If
        frmBeam_Full.txtSUP_Axis_Label_Pre.Text = ""
        SYS_Load_File_Status = False
    End Sub
    Sub ReList_MBB_Bar()
        frmBeam_Full.lstMBB_Bar.Items.Clear()
        ' Sorts Bar_Main_Bottom_List in place by start node before listing it. Each pair found out
        ' of order is passed to Trao_Doi_Gia_Tri. After this, list row k shows array entry k+1,
        ' which Select_Bar_Main_Bottom_by_Span_ID depends on.
        For i = 1 To Bar_Main_Bottom_Num - 1
            For j = i + 1 To Bar_Main_Bottom_Num
                If Bar_Main_Bottom_List(i).D_SNode > Bar_Main_Bottom_List(j).D_SNode Then
                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Main_Bottom_List(i), Bar_Main_Bottom_List(j))
                End If
            Next
        Next
        For i = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(i)
                Dim tStr As String
                ' Row text is the count, a separator character, then the diameter.
                tStr = .C_Quantity & Chr(216) & .B_Fi
                frmBeam_Full.lstMBB_Bar.Items.Add(tStr)
            End With
        Next
    End Sub
    Sub ReList_MBB_SNode()
        frmBeam_Full.cboMBB_SNode.Items.Clear()
        frmBeam_Full.cboMBB_ENode.Items.Clear()
        ' Offers start nodes 0 to Span_Num-1 that lie inside no existing main bottom bar. Node i
        ' is taken when D_SNode <= i < E_ENode, so a bar's own end node stays free. Example: on a
        ' 4-span beam, one bar from node 0 to node 2 leaves nodes 2 and 3.
        For i = 0 To Span_Num - 1
            For j = 1 To Bar_Main_Bottom_Num
                If i >= Bar_Main_Bottom_List(j).D_SNode And i < Bar_Main_Bottom_List(j).E_ENode Then
                    GoTo Next_i
                End If
            Next
            frmBeam_Full.cboMBB_SNode.Items.Add(i)
Next_i:
        Next
        ' The first free node is preselected. With none free, nothing is selected and the end-node
        ' combo, cleared above, stays empty.
        If frmBeam_Full.cboMBB_SNode.Items.Count > 0 Then
            frmBeam_Full.cboMBB_SNode.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_MBB_ENode(ByVal SNode As Integer)
        frmBeam_Full.cboMBB_ENode.Items.Clear()

        'Uu Tien Quet Nhung Thanh Bar Chua Tao
        'Quet toan bo nhung doan ko bi trung lap
        For j = SNode + 1 To Span_Num
            ' The scan stops at the first span after SNode that an existing main bottom bar
            ' covers. The GoTo leaves both loops at once.
            For i = 1 To Bar_Main_Bottom_Num
                If j > Bar_Main_Bottom_List(i).D_SNode And j <= Bar_Main_Bottom_List(i).E_ENode Then
                    GoTo Break_i
                End If
            Next

            ' The scan also stops when span j differs from span SNode+1 in the value D_Dy minus
            ' B_H or in E_BarCapacity_ID, or when Dx or B minus Dx changes by more than 50 from
            ' the previous span. The change tests apply only after the first span, which has no
            ' previous span inside the run.
            If Span_List(SNode + 1).B_Section.D_Dy - Span_List(SNode + 1).B_Section.B_H <> Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H _
                OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.C_Dx) > 50) _
                OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.A_B - Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.A_B + Span_List(j - 1).B_Section.C_Dx) > 50) _
                OrElse Span_List(j).E_BarCapacity_ID <> Span_List(SNode + 1).E_BarCapacity_ID Then
                Exit For
            End If


            frmBeam_Full.cboMBB_ENode.Items.Add(j)
        Next
Break_i:

        ' The last item, the farthest reachable node, is preselected. Example: 4 free spans where
        ' span 3 has another capacity ID give items 1 and 2, and 2 is selected.
        If frmBeam_Full.cboMBB_ENode.Items.Count > 0 Then
            frmBeam_Full.cboMBB_ENode.SelectedIndex = frmBeam_Full.cboMBB_ENode.Items.Count - 1
        End If
    End Sub
    Sub ReList_MBB_Quantity(ByVal SNode As Integer)

        frmBeam_Full.cboMBB_Quantity.Items.Clear()
        Dim A_Capa As Bar_Capacity_Info
        ' The capacity case is worked out again from span SNode+1's width, not read from its
        ' stored E_BarCapacity_ID.
        A_Capa = Bar_Capacity(Return_BarCapacity_ID_by_B(Span_List(SNode + 1).B_Section.A_B))
        With frmBeam_Full.cboMBB_Quantity
            ' ArrayList indexes from zero, hence i - 1. Unlike the additional-bar lists, every
            ' main option is listed.
            For i = 1 To A_Capa.B_Main_Bottom_Quantity.Count
                .Items.Add(A_Capa.B_Main_Bottom_Quantity(i - 1))
            Next
            ' The last option is preselected.
            .SelectedIndex = .Items.Count - 1
        End With
    End Sub
    Sub Select_Bar_Main_Bottom(ByVal Bar_ID As Integer)
        Dim A_Bar As Bar_Main_Info
        A_Bar = Bar_Main_Bottom_List(Bar_ID)

        ' The flag is raised before any control is written and lowered before Draw_Model.
        SYS_Load_File_Status = True

        Form_Select_Combo_by_Item(frmBeam_Full.cboMBB_Fi, A_Bar.B_Fi)
        ' Each node combo is given just the bar's own node, so no other node can be chosen while
        ' this bar is shown.
        frmBeam_Full.cboMBB_SNode.Items.Clear()
        frmBeam_Full.cboMBB_SNode.Items.Add(A_Bar.D_SNode)
        frmBeam_Full.cboMBB_SNode.SelectedIndex = 0

        frmBeam_Full.cboMBB_ENode.Items.Clear()
        frmBeam_Full.cboMBB_ENode.Items.Add(A_Bar.E_ENode)
        frmBeam_Full.cboMBB_ENode.SelectedIndex = 0
        ' The quantity options must be filled for the bar's first span before
        ' Form_Select_Combo_by_Item looks up the stored quantity among them.
        ReList_MBB_Quantity(A_Bar.D_SNode)


        Form_Select_Combo_by_Item(frmBeam_Full.cboMBB_Quantity, A_Bar.C_Quantity)

        SYS_Load_File_Status = False

        ' The Add button is disabled while a stored bar is loaded in the editor.
        frmBeam_Full.butMBB_Add.Enabled = False

        Draw_Model()
    End Sub
    Sub Select_Bar_Main_Bottom_by_Span_ID(ByVal Span_ID As Integer)
        For i = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(i)
                ' The first bar in list order that covers Span_ID gives the row. Row i-1 matches
                ' entry i only after ReList_MBB_Bar has sorted and listed the array. When no bar
                ' covers the span, the selection is left as it was.
                If .D_SNode <= Span_ID - 1 And .E_ENode >= Span_ID Then
                    frmBeam_Full.lstMBB_Bar.SelectedIndex = i - 1
                    GoTo Break_i
                End If
            End With
        Next
Break_i:
    End Sub
    Sub ReList_ABB_Bar()
        'Sap xep thu tu thep
        frmBeam_Full.lstABB_Bar.Items.Clear()
        ' First pass: sorts the entries by layer.
        For i = 1 To Bar_Add_Bottom_Num - 1
            For j = i + 1 To Bar_Add_Bottom_Num

                If Bar_Add_Bottom_List(i).D_Loc > Bar_Add_Bottom_List(j).D_Loc Then
                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Add_Bottom_List(i), Bar_Add_Bottom_List(j))
                End If

            Next
        Next


        For i = 1 To Bar_Add_Bottom_Num - 1
            For j = i + 1 To Bar_Add_Bottom_Num
                ' Second pass: compares only pairs on the same layer, which the first pass has
                ' grouped together, and orders each group by start node.
                If Bar_Add_Bottom_List(i).D_Loc = Bar_Add_Bottom_List(j).D_Loc And Bar_Add_Bottom_List(i).E_SNode > Bar_Add_Bottom_List(j).E_SNode Then

                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Add_Bottom_List(i), Bar_Add_Bottom_List(j))

                End If
            Next
        Next

        For i = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                Dim tStr As String
                ' Row text is "Lớp" with the layer number, then the count, separator and diameter.
                tStr = "Lớp " & .D_Loc & ":" & .C_Quantity & Chr(216) & .B_Fi

                frmBeam_Full.lstABB_Bar.Items.Add(tStr)
            End With
        Next
    End Sub
    Sub ReList_ABB_SNode(ByVal Loc As Integer)
        frmBeam_Full.cboABB_SNode.Items.Clear()
        frmBeam_Full.cboABB_ENode.Items.Clear()
        ' Offers start nodes for a new additional bottom bar on layer Loc. A node is dropped when
        ' an existing bar on that layer covers it (E_SNode <= node < G_ENode).
        For i = 0 To Span_Num - 1
            For j = 1 To Bar_Add_Bottom_Num
                If i >= Bar_Add_Bottom_List(j).E_SNode And i < Bar_Add_Bottom_List(j).G_ENode And Bar_Add_Bottom_List(j).D_Loc = Loc Then
                    GoTo Next_i
                End If
            Next
            For j = 1 To Bar_Main_Bottom_Num
                ' Layer 1 only: a node is also dropped when a main bottom bar covering it already
                ' holds the full A_Capacity for its first span's width. Example: a main bar of 4
                ' where capacity is 4 removes its nodes from layer 1 but not from layers 2 and 3.
                If i >= Bar_Main_Bottom_List(j).D_SNode And i < Bar_Main_Bottom_List(j).E_ENode And Loc = 1 Then
                    If Bar_Main_Bottom_List(j).C_Quantity = Bar_Capacity(Return_BarCapacity_ID_by_B(Span_List(Bar_Main_Bottom_List(j).D_SNode + 1).B_Section.A_B)).A_Capacity Then
                        GoTo Next_i
                    End If
                End If
            Next

            frmBeam_Full.cboABB_SNode.Items.Add(i)
Next_i:
        Next
        If frmBeam_Full.cboABB_SNode.Items.Count > 0 Then
            frmBeam_Full.cboABB_SNode.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_ABB_SType_EType(ByVal Loc As Integer)
        With frmBeam_Full
            .cboABB_SType.Items.Clear()
            .cboABB_EType.Items.Clear()
            .cboABB_SType.Items.Add(1)
            .cboABB_SType.Items.Add(2)
            .cboABB_SType.Items.Add(3)

            .cboABB_EType.Items.Add(1)
            .cboABB_EType.Items.Add(2)
            .cboABB_EType.Items.Add(3)
            ' Both type combos list 1, 2 and 3, and each preselects the default from
            ' SYS_Config_Parameter.
            Form_Select_Combo_by_Item(.cboABB_SType, SYS_Config_Parameter.G_Bar_Add_Bottom_SType_EType)
            Form_Select_Combo_by_Item(.cboABB_EType, SYS_Config_Parameter.G_Bar_Add_Bottom_SType_EType)
        End With
    End Sub
    Sub ReList_ABB_ENode(ByVal Loc As Integer, ByVal SNode As Integer)
        frmBeam_Full.cboABB_ENode.Items.Clear()

        'Uu Tien Quet Nhung Thanh Bar Chua Tao
        'Quet toan bo nhung doan ko bi trung lap
        For j = SNode + 1 To Span_Num
            ' Same scan as ReList_MBB_ENode, except that only bars on layer Loc block it.
            For i = 1 To Bar_Add_Bottom_Num
                If j > Bar_Add_Bottom_List(i).E_SNode And j <= Bar_Add_Bottom_List(i).G_ENode And Bar_Add_Bottom_List(i).D_Loc = Loc Then
                    GoTo Break_i
                End If
            Next

            If Span_List(SNode + 1).B_Section.D_Dy - Span_List(SNode + 1).B_Section.B_H <> Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H _
            OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.C_Dx) > 50) _
            OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.A_B - Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.A_B + Span_List(j - 1).B_Section.C_Dx) > 50) _
            OrElse Span_List(SNode + 1).E_BarCapacity_ID <> Span_List(j).E_BarCapacity_ID Then
                Exit For
            End If

            frmBeam_Full.cboABB_ENode.Items.Add(j)
        Next
Break_i:

        ' Unlike the main-bar version, the first and nearest node is preselected.
        If frmBeam_Full.cboABB_ENode.Items.Count > 0 Then
            frmBeam_Full.cboABB_ENode.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_ABB_Quantity(ByVal Loc As Integer, ByVal SNode As Integer)
        'Hơi Sợ Nếu Sửa Thép Ở 1_Đoạn.. Thì Nó Sẽ Bị Thay Đổi Nên Lại Load Cái Rebar_List
        Dim A_Bar_Capa As Bar_Capacity_Info
        ' The capacity case is read from span SNode+1's stored E_BarCapacity_ID.
        A_Bar_Capa = Bar_Capacity(Span_List(SNode + 1).E_BarCapacity_ID)
        ' Get_Rebar_List runs again so that the main count read below matches the current bar
        ' lists.
        Get_Rebar_List()
        frmBeam_Full.cboABB_Quantity.Items.Clear()
        Select Case Loc
            Case 1
                Dim An_d2 As Integer
                An_d2 = Rebar_List(SNode + 1).A_SNode.B_Bottom.A_n
                ' Index 0 holds the 0 option, so the loop starts at 1.
                For i = 1 To A_Bar_Capa.C_Add_Bottom_Loc1_Quantity.Count - 1
                    Dim tx As Integer
                    tx = A_Bar_Capa.C_Add_Bottom_Loc1_Quantity(i)
                    ' A layer-1 option is listed only if it fits beside the main bars at span
                    ' SNode+1's start point. Example: capacity 4, main count 2 and options 0 and 2
                    ' offer 2, since 2 + 2 <= 4; a main count of 4 offers nothing.
                    If tx + An_d2 <= A_Bar_Capa.A_Capacity Then
                        frmBeam_Full.cboABB_Quantity.Items.Add(tx)
                    End If
                Next
            Case 2, 3

                ' Layers 2 and 3 list every nonzero option, with no capacity check.
                For i = 1 To A_Bar_Capa.D_Add_Bottom_Loc2_Quantity.Count - 1
                    frmBeam_Full.cboABB_Quantity.Items.Add(A_Bar_Capa.D_Add_Bottom_Loc2_Quantity(i))
                Next
        End Select
        ' The last option is preselected.
        If frmBeam_Full.cboABB_Quantity.Items.Count > 0 Then
            frmBeam_Full.cboABB_Quantity.SelectedIndex = frmBeam_Full.cboABB_Quantity.Items.Count - 1
        End If
        ' The quantity of the last entry in Bar_Add_Bottom_List is then tried as the selection;
        ' any exception from this step is caught and ignored.
        Try
            frmBeam_Full.cboABB_Quantity.SelectedItem = Bar_Add_Bottom_List(Bar_Add_Bottom_Num).C_Quantity
        Catch ex As Exception

        End Try

    End Sub
    Sub Select_Bar_Add_Bottom(ByVal Bar_ID As Integer)
        Dim A_Bar As Bar_Add_Info
        A_Bar = Bar_Add_Bottom_List(Bar_ID)
        SYS_Load_File_Status = True

        ' Order matters here. The type lists are rebuilt before the stored start type is selected.
        ' ReList_ABB_Quantity, which also reruns Get_Rebar_List, fills the quantity options before
        ' the stored quantity is looked up.
        Form_Select_Combo_by_Item(frmBeam_Full.cboABB_Loc, A_Bar.D_Loc)
        Form_Select_Combo_by_Item(frmBeam_Full.cboABB_Fi, A_Bar.B_Fi)
        frmBeam_Full.cboABB_SNode.Items.Clear()
        frmBeam_Full.cboABB_SNode.Items.Add(A_Bar.E_SNode)
        frmBeam_Full.cboABB_SNode.SelectedIndex = 0
        ReList_ABB_SType_EType(A_Bar.D_Loc)
        Form_Select_Combo_by_Item(frmBeam_Full.cboABB_SType, A_Bar.F_SType)

        frmBeam_Full.cboABB_ENode.Items.Clear()
        frmBeam_Full.cboABB_ENode.Items.Add(A_Bar.G_ENode)
        frmBeam_Full.cboABB_ENode.SelectedIndex = 0
        Form_Select_Combo_by_Item(frmBeam_Full.cboABB_EType, A_Bar.H_EType)
        ReList_ABB_Quantity(A_Bar.D_Loc, A_Bar.E_SNode)

        Form_Select_Combo_by_Item(frmBeam_Full.cboABB_Quantity, A_Bar.C_Quantity)
        SYS_Load_File_Status = False
        frmBeam_Full.butABB_Add.Enabled = False

        Draw_Model()
    End Sub
    Sub Select_Bar_Add_Bottom_by_Span_ID(ByVal Span_ID As Integer, ByVal Y As Decimal)
        For i = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                If .E_SNode <= Span_ID - 1 And .G_ENode >= Span_ID Then
                    ' The bar's level is the value D_Dy minus B_H of its first span, passed
                    ' through Design_Doi_Toa_Do_Y before it is compared with Y.
                    Dim Dam_Y As Decimal = Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H
                    Dam_Y = Design_Doi_Toa_Do_Y(Dam_Y)
                    ' A converted level at or below Y picks a layer-1 bar, and one above Y picks a
                    ' layer-2 bar. Layer-3 bars are never chosen here, and the first matching bar
                    ' in list order wins.
                    If (Dam_Y <= Y And .D_Loc = 1) Or (Dam_Y > Y And .D_Loc = 2) Then
                        frmBeam_Full.lstABB_Bar.SelectedIndex = i - 1
                        GoTo Break_i
                    End If
                End If
            End With
        Next
Break_i:

    End Sub
    Sub ReList_MTB_Bar()
        frmBeam_Full.lstMTB_Bar.Items.Clear()
        ' Same in-place sort and listing as ReList_MBB_Bar, applied to the main top list.
        For i = 1 To Bar_Main_Top_Num - 1
            For j = i + 1 To Bar_Main_Top_Num
                If Bar_Main_Top_List(i).D_SNode > Bar_Main_Top_List(j).D_SNode Then
                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Main_Top_List(i), Bar_Main_Top_List(j))
                End If
            Next
        Next
        For i = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(i)
                Dim tStr As String
                tStr = .C_Quantity & Chr(216) & .B_Fi
                frmBeam_Full.lstMTB_Bar.Items.Add(tStr)
            End With
        Next
    End Sub
    Sub ReList_MTB_SNode()
        frmBeam_Full.cboMTB_SNode.Items.Clear()
        frmBeam_Full.cboMTB_ENode.Items.Clear()
        ' Same start-node filter as ReList_MBB_SNode, applied to main top bars.
        For i = 0 To Span_Num - 1
            For j = 1 To Bar_Main_Top_Num
                If i >= Bar_Main_Top_List(j).D_SNode And i < Bar_Main_Top_List(j).E_ENode Then
                    GoTo Next_i
                End If
            Next
            frmBeam_Full.cboMTB_SNode.Items.Add(i)
Next_i:
        Next
        If frmBeam_Full.cboMTB_SNode.Items.Count > 0 Then
            frmBeam_Full.cboMTB_SNode.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_MTB_ENode(ByVal SNode As Integer)
        frmBeam_Full.cboMTB_ENode.Items.Clear()

        'Uu Tien Quet Nhung Thanh Bar Chua Tao
        'Quet toan bo nhung doan ko bi trung lap
        For j = SNode + 1 To Span_Num
            For i = 1 To Bar_Main_Top_Num
                If j > Bar_Main_Top_List(i).D_SNode And j <= Bar_Main_Top_List(i).E_ENode Then
                    GoTo Break_i
                End If
            Next

            ' Same as ReList_MBB_ENode, except that it compares D_Dy itself, the value the top
            ' stretches split on, instead of D_Dy minus B_H.
            If Span_List(SNode + 1).B_Section.D_Dy <> Span_List(j).B_Section.D_Dy _
            OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.C_Dx) > 50) _
            OrElse (j > SNode + 1 And Math.Abs(Span_List(j).B_Section.A_B - Span_List(j).B_Section.C_Dx - Span_List(j - 1).B_Section.A_B + Span_List(j - 1).B_Section.C_Dx) > 50) _
            OrElse Span_List(SNode + 1).E_BarCapacity_ID <> Span_List(j).E_BarCapacity_ID Then
                Exit For
            End If


            frmBeam_Full.cboMTB_ENode.Items.Add(j)
        Next
Break_i:

        If frmBeam_Full.cboMTB_ENode.Items.Count > 0 Then
            frmBeam_Full.cboMTB_ENode.SelectedIndex = frmBeam_Full.cboMTB_ENode.Items.Count - 1
        End If
    End Sub
    Sub ReList_MTB_Quantity(ByVal SNode As Integer)
        frmBeam_Full.cboMTB_Quantity.Items.Clear()
        Dim A_Capa As Bar_Capacity_Info
        ' The capacity case comes from span SNode+1's width, as in the bottom version.
        A_Capa = Bar_Capacity(Return_BarCapacity_ID_by_B(Span_List(SNode + 1).B_Section.A_B))
        With frmBeam_Full.cboMTB_Quantity
            For i = 1 To A_Capa.E_Main_Top_Quantity.Count
                .Items.Add(A_Capa.E_Main_Top_Quantity(i - 1))
            Next
            ' Unlike the bottom version, the first option is preselected.
            .SelectedIndex = 0
        End With
    End Sub
    Sub Select_Bar_Main_Top(ByVal Bar_ID)
        Dim A_Bar As Bar_Main_Info
        A_Bar = Bar_Main_Top_List(Bar_ID)

        SYS_Load_File_Status = True

        Form_Select_Combo_by_Item(frmBeam_Full.cboMTB_Fi, A_Bar.B_Fi)
        frmBeam_Full.cboMTB_SNode.Items.Clear()
        frmBeam_Full.cboMTB_SNode.Items.Add(A_Bar.D_SNode)
        frmBeam_Full.cboMTB_SNode.SelectedIndex = 0

        frmBeam_Full.cboMTB_ENode.Items.Clear()
        frmBeam_Full.cboMTB_ENode.Items.Add(A_Bar.E_ENode)
        frmBeam_Full.cboMTB_ENode.SelectedIndex = 0

        ' The quantity options are not rebuilt here. The stored quantity is looked up among the
        ' items cboMTB_Quantity already holds.
        Form_Select_Combo_by_Item(frmBeam_Full.cboMTB_Quantity, A_Bar.C_Quantity)

        frmBeam_Full.butMTB_Add.Enabled = False


        SYS_Load_File_Status = False
        Draw_Model()
    End Sub
    Sub Select_Bar_Main_Top_by_Span_ID(ByVal Span_ID As Integer)
        For i = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(i)
                ' Same first-match rule as the bottom version; the row index lines up with the
                ' array only after ReList_MTB_Bar has run.
                If .D_SNode <= Span_ID - 1 And .E_ENode >= Span_ID Then
                    frmBeam_Full.lstMTB_Bar.SelectedIndex = i - 1
                    GoTo Break_i
                End If
            End With
        Next
Break_i:
    End Sub
    Sub ReList_ATB_Bar()
        'Sap xep thu tu thep // Chac la Chua Can
        For i = 1 To Bar_Add_Top_Num - 1
            ' Same two-pass ordering as ReList_ABB_Bar: first by layer, then by start node within
            ' each layer.
            For j = i + 1 To Bar_Add_Top_Num

                If Bar_Add_Top_List(i).D_Loc > Bar_Add_Top_List(j).D_Loc Then
                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Add_Top_List(i), Bar_Add_Top_List(j))
                End If

            Next
        Next
        For i = 1 To Bar_Add_Top_Num - 1
            For j = i + 1 To Bar_Add_Top_Num
                If Bar_Add_Top_List(i).D_Loc = Bar_Add_Top_List(j).D_Loc And Bar_Add_Top_List(i).E_SNode > Bar_Add_Top_List(j).E_SNode Then

                    'Thay Doi Vi Tri diem thu i va j
                    Trao_Doi_Gia_Tri(Bar_Add_Top_List(i), Bar_Add_Top_List(j))

                End If
            Next
        Next

        ' The list box is cleared after sorting and then refilled in the new order.
        frmBeam_Full.lstATB_Bar.Items.Clear()
        For i = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                Dim tStr As String
                tStr = "Lớp " & .D_Loc & ":" & .C_Quantity & Chr(216) & .B_Fi
                frmBeam_Full.lstATB_Bar.Items.Add(tStr)
            End With
        Next
    End Sub
    Sub ReList_ATB_SNode(ByVal Loc As Integer)
        frmBeam_Full.cboATB_SNode.Items.Clear()
        frmBeam_Full.cboATB_SType.Items.Clear()
        frmBeam_Full.cboATB_ENode.Items.Clear()
        frmBeam_Full.cboATB_EType.Items.Clear()
        ' Offers nodes 0 to Span_Num where a new additional top bar on layer Loc may start, after
        ' Rebar_List is refreshed.
        Get_Rebar_List()
        ' The loop reads Span_List(0) and Span_List(Span_Num + 1), so both slots must exist.
        For i = 0 To Span_Num
            Dim tCapa1 As Bar_Capacity_Info 'Span(i)
            Dim tCapa2 As Bar_Capacity_Info ' Span(i+1)
            ' tCapa1 belongs to span i, left of node i, and tCapa2 to span i+1, right of it.
            tCapa1 = Bar_Capacity(Span_List(i).E_BarCapacity_ID)
            tCapa2 = Bar_Capacity(Span_List(i + 1).E_BarCapacity_ID)
            Select Case Loc
                Case 1
                    If i = 0 Then
                        ' For layer 1, a side of a node is occupied when its point already has
                        ' layer-1 bars or a main top count equal to that span's A_Capacity. The
                        ' first node has only a right side to test.
                        If Rebar_List(1).A_SNode.A_Top.C_m > 0 _
                        Or Rebar_List(1).A_SNode.A_Top.A_n = tCapa2.A_Capacity Then
                            'Next Neu Bien Tu Do hay Bien Do
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    ElseIf i = Span_Num Then
                        ' The last node has only a left side, the end point of the last span.
                        If Rebar_List(Span_Num).C_ENode.A_Top.C_m > 0 _
                        Or Rebar_List(Span_Num).C_ENode.A_Top.A_n = tCapa1.A_Capacity Then

                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If

                    Else
                        ' An inner node is dropped only when both sides are occupied. Example: a
                        ' node whose left side holds a full main count and whose right side is
                        ' free stays on the list.
                        If (Rebar_List(i).C_ENode.A_Top.C_m > 0 Or Rebar_List(i).C_ENode.A_Top.A_n = tCapa1.A_Capacity) _
                        And (Rebar_List(i + 1).A_SNode.A_Top.C_m > 0 Or Rebar_List(i + 1).A_SNode.A_Top.A_n = tCapa2.A_Capacity) Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    End If
                Case 2
                    If i = 0 Then
                        ' For layers 2 and 3, only bars of the layer itself occupy a side. Main
                        ' bars and capacity are not considered.
                        If Rebar_List(1).A_SNode.A_Top.E_k > 0 Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    ElseIf i = Span_Num Then
                        If Rebar_List(Span_Num).C_ENode.A_Top.E_k > 0 Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    Else
                        If (Rebar_List(i).C_ENode.A_Top.E_k > 0 And Rebar_List(i + 1).A_SNode.A_Top.E_k > 0) Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    End If
                Case 3
                    If i = 0 Then
                        If Rebar_List(1).A_SNode.A_Top.G_k3 > 0 Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    ElseIf i = Span_Num Then
                        If Rebar_List(Span_Num).C_ENode.A_Top.G_k3 > 0 Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    Else
                        If (Rebar_List(i).C_ENode.A_Top.G_k3 > 0 And Rebar_List(i + 1).A_SNode.A_Top.G_k3 > 0) Then
                            'Next
                        Else
                            frmBeam_Full.cboATB_SNode.Items.Add(i)
                        End If
                    End If
            End Select
        Next
        If frmBeam_Full.cboATB_SNode.Items.Count > 0 Then
            frmBeam_Full.cboATB_SNode.SelectedIndex = 0
        End If
        ' After the first node is preselected, Form_Select_Combo_by_Item is called for each node
        ' from Span_Num down to the start node of the last entry in Bar_Add_Top_List, so the call
        ' for that start node comes last.
        For i = Span_Num To Bar_Add_Top_List(Bar_Add_Top_Num).E_SNode Step -1
            Form_Select_Combo_by_Item(frmBeam_Full.cboATB_SNode, i)
        Next
    End Sub
    Sub ReList_ATB_SType(ByVal Loc As Integer, ByVal SNode As Integer)
        frmBeam_Full.cboATB_SType.Items.Clear()
        ' Offers the side of SNode where a new top bar starts. Type 1 is the end point of span
        ' SNode, left of the node. Type 2 is the start point of span SNode+1, right of it. This
        ' matches the tests in Get_Rebar_List.
        Get_Rebar_List()
        Dim tCapa1 As Bar_Capacity_Info 'Span(i)
        Dim tCapa2 As Bar_Capacity_Info ' Span(i+1)
        ' Both tables are built before the end-node check, so Span_List(SNode) and Span_List(SNode
        ' + 1) are read even at the first and last node.
        tCapa1 = Bar_Capacity(Span_List(SNode).E_BarCapacity_ID)
        tCapa2 = Bar_Capacity(Span_List(SNode + 1).E_BarCapacity_ID)

        ' The first node can only start to the right and the last node only to the left. Span_Num
        ' works as a Case value because VB compares Case expressions at run time.
        Select Case SNode
            Case 0
                frmBeam_Full.cboATB_SType.Items.Add(2)
                GoTo Next_Exit

            Case Span_Num
                frmBeam_Full.cboATB_SType.Items.Add(1)
                GoTo Next_Exit

        End Select

        Select Case Loc
            Case 1
                ' At an inner node on layer 1, a side is offered when its main count is below
                ' A_Capacity and it has no layer-1 bars.
                If Rebar_List(SNode).C_ENode.A_Top.A_n < tCapa1.A_Capacity And Rebar_List(SNode).C_ENode.A_Top.C_m = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(1)
                End If

                If Rebar_List(SNode + 1).A_SNode.A_Top.A_n < tCapa2.A_Capacity And Rebar_List(SNode + 1).A_SNode.A_Top.C_m = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(2)
                End If
            Case 2
                ' For layers 2 and 3, a side is offered when it has none of the layer's bars.
                If Rebar_List(SNode).C_ENode.A_Top.E_k = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(1)
                End If

                If Rebar_List(SNode + 1).A_SNode.A_Top.E_k = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(2)
                End If
            Case 3
                If Rebar_List(SNode).C_ENode.A_Top.G_k3 = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(1)
                End If

                If Rebar_List(SNode + 1).A_SNode.A_Top.G_k3 = 0 Then
                    frmBeam_Full.cboATB_SType.Items.Add(2)
                End If
        End Select
Next_Exit:
        If frmBeam_Full.cboATB_SType.Items.Count > 0 Then
            frmBeam_Full.cboATB_SType.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_ATB_ENode(ByVal Loc As Integer, ByVal SNode As Integer, ByVal SType As Integer)
        frmBeam_Full.cboATB_ENode.Items.Clear()
        ' SNode itself is listed first, which allows a bar that starts and ends on the same node.
        frmBeam_Full.cboATB_ENode.Items.Add(SNode)
        Dim tCapa1 As Bar_Capacity_Info 'Span(i)
        ' tCapa1 is the capacity on the side where the bar starts: span SNode for type 1, span
        ' SNode+1 for type 2.
        tCapa1 = Bar_Capacity(Span_List(SNode).E_BarCapacity_ID)
        If SType = 2 Then
            tCapa1 = Bar_Capacity(Span_List(SNode + 1).E_BarCapacity_ID)
        End If

        For i = SNode + 1 To Span_Num

            ' The scan stops at the first span that differs from span SNode+1 in D_Dy, in
            ' E_BarCapacity_ID, or in Dx by more than SYS_Lech_Mep_Dam_Cho_Phep.
            If Span_List(i).B_Section.D_Dy <> Span_List(SNode + 1).B_Section.D_Dy _
                OrElse Span_List(i).E_BarCapacity_ID <> Span_List(SNode + 1).E_BarCapacity_ID _
                OrElse Math.Abs(Span_List(i).B_Section.C_Dx - Span_List(SNode + 1).B_Section.C_Dx) > SYS_Lech_Mep_Dam_Cho_Phep Then
                Exit For
            End If
            Select Case Loc
                Case 1
                    ' The scan also stops when either end point of span i is already occupied for
                    ' this layer, so node i is offered only when the whole of span i is free.
                    ' Example: SNode 1 on layer 2, with span 2 free and span 3's end holding
                    ' layer-2 bars, gives items 1 and 2.
                    If Rebar_List(i).A_SNode.A_Top.A_n = tCapa1.A_Capacity Or Rebar_List(i).A_SNode.A_Top.C_m > 0 Then
                        Exit For
                    ElseIf Rebar_List(i).C_ENode.A_Top.A_n = tCapa1.A_Capacity Or Rebar_List(i).C_ENode.A_Top.C_m > 0 Then
                        Exit For
                    End If
                Case 2
                    If Rebar_List(i).A_SNode.A_Top.E_k > 0 Then
                        Exit For
                    ElseIf Rebar_List(i).C_ENode.A_Top.E_k > 0 Then
                        Exit For
                    End If
                Case 3
                    If Rebar_List(i).A_SNode.A_Top.G_k3 > 0 Then
                        Exit For
                    ElseIf Rebar_List(i).C_ENode.A_Top.G_k3 > 0 Then
                        Exit For
                    End If
            End Select
            frmBeam_Full.cboATB_ENode.Items.Add(i)

        Next

        ' The first item, SNode, is preselected.
        If frmBeam_Full.cboATB_ENode.Items.Count > 0 Then
            frmBeam_Full.cboATB_ENode.SelectedIndex = 0
        End If

    End Sub
    Sub ReList_ATB_EType(ByVal Loc As Integer, ByVal SNode As Integer, ByVal SType As Integer, ByVal ENode As Integer)
        frmBeam_Full.cboATB_EType.Items.Clear()
        Get_Rebar_List()
        ' Offers how a bar ends at ENode. Type 1 carries the bar into the start point of span
        ' ENode+1, and type 2 stops it at the end point of span ENode. Node 0 allows only type 1,
        ' and the last node only type 2.
        Select Case ENode
            Case 0 'Đầu dầm
                frmBeam_Full.cboATB_EType.Items.Add(1)
                GoTo Next_Exit

            Case Span_Num 'Cuối dầm
                frmBeam_Full.cboATB_EType.Items.Add(2)

                GoTo Next_Exit

        End Select

        Dim tCapa1 As Bar_Capacity_Info
        ' The capacity limit is checked on span ENode+1, the span that type 1 would reach into.
        tCapa1 = Bar_Capacity(Span_List(ENode + 1).E_BarCapacity_ID)
        Select Case Loc
            Case 1
                ' For layer 1, type 1 needs span ENode+1's start point to be free of layer-1 bars
                ' and below capacity.
                If Rebar_List(ENode + 1).A_SNode.A_Top.C_m = 0 And Rebar_List(ENode + 1).A_SNode.A_Top.A_n < tCapa1.A_Capacity Then

                    'Moi Xet truong Hop Top/Bottom xem ben Node co the ngat hay ko
                    If SType = 2 And SNode = ENode Then
                        ' A bar that starts on the right of the same node can still end with type
                        ' 1, since it then occupies just that one start point.
                        frmBeam_Full.cboATB_EType.Items.Add(1)
                    Else
                        'Dam Sẽ Phù Hợp Hơn Khi 2 Dam Cùng Bar_Capacity_ID và Trục Và Chiều Cao Dim Bằng Nhau
                        If Span_List(ENode).E_BarCapacity_ID = Span_List(ENode + 1).E_BarCapacity_ID _
                        And Math.Abs(Span_List(ENode).B_Section.C_Dx - Span_List(ENode + 1).B_Section.C_Dx) <= SYS_Lech_Mep_Dam_Cho_Phep _
                        And Span_List(ENode).B_Section.D_Dy = Span_List(ENode + 1).B_Section.D_Dy Then
                            ' Otherwise type 1 also needs spans ENode and ENode+1 to share the
                            ' capacity ID and D_Dy, with Dx within SYS_Lech_Mep_Dam_Cho_Phep.
                            frmBeam_Full.cboATB_EType.Items.Add(1)
                        End If
                    End If

                End If
            ' Layers 2 and 3 use the same structure, but the first test is only that the layer's
            ' own bars are absent from span ENode+1's start.
            Case 2
                If Rebar_List(ENode + 1).A_SNode.A_Top.E_k = 0 Then

                    'Moi Xet truong Hop Top/Bottom xem ben Node co the ngat hay ko
                    If SType = 2 And SNode = ENode Then
                        frmBeam_Full.cboATB_EType.Items.Add(1)
                    Else
                        'Dam Sẽ Phù Hợp Hơn Khi 2 Dam Cùng Bar_Capacity_ID và Trục Và Chiều Cao Dim Bằng Nhau
                        If Span_List(ENode).E_BarCapacity_ID = Span_List(ENode + 1).E_BarCapacity_ID _
                        And Math.Abs(Span_List(ENode).B_Section.C_Dx - Span_List(ENode + 1).B_Section.C_Dx) <= SYS_Lech_Mep_Dam_Cho_Phep _
                        And Span_List(ENode).B_Section.D_Dy = Span_List(ENode + 1).B_Section.D_Dy Then
                            frmBeam_Full.cboATB_EType.Items.Add(1)
                        End If
                    End If

                End If
            Case 3
                If Rebar_List(ENode + 1).A_SNode.A_Top.G_k3 = 0 Then

                    'Moi Xet truong Hop Top/Bottom xem ben Node co the ngat hay ko
                    If SType = 2 And SNode = ENode Then
                        frmBeam_Full.cboATB_EType.Items.Add(1)
                    Else
                        'Dam Sẽ Phù Hợp Hơn Khi 2 Dam Cùng Bar_Capacity_ID và Trục Và Chiều Cao Dim Bằng Nhau
                        If Span_List(ENode).E_BarCapacity_ID = Span_List(ENode + 1).E_BarCapacity_ID _
                        And Math.Abs(Span_List(ENode).B_Section.C_Dx - Span_List(ENode + 1).B_Section.C_Dx) <= SYS_Lech_Mep_Dam_Cho_Phep _
                        And Span_List(ENode).B_Section.D_Dy = Span_List(ENode + 1).B_Section.D_Dy Then
                            frmBeam_Full.cboATB_EType.Items.Add(1)
                        End If
                    End If

                End If
        End Select

        ' Type 2 is offered except when the bar starts on the right of the node it ends on. With
        ' both ends at one node, that bar would fill no point in Get_Rebar_List. Example: SType 2
        ' with SNode = ENode = 3 offers only type 1, so the bar occupies just span 4's start
        ' point.
        If SType = 1 Or (SType = 2 And SNode <> ENode) Then
            frmBeam_Full.cboATB_EType.Items.Add(2)
        End If

Next_Exit:
        If frmBeam_Full.cboATB_EType.Items.Count > 0 Then
            frmBeam_Full.cboATB_EType.SelectedIndex = 0
        End If
    End Sub
    Sub ReList_ATB_Quantity(ByVal Loc As Integer, ByVal SNode As Integer, ByVal SType As Integer, ByVal ENode As Integer, ByVal EType As Integer)
        frmBeam_Full.cboATB_Quantity.Items.Clear()
        Dim tDam_B As Decimal
        Dim A_Bar_Capa As Bar_Capacity_Info
        ' The width, and from it the capacity case, come from the side where the bar starts: span
        ' SNode for type 1, span SNode+1 for type 2.
        If SType = 1 Then
            tDam_B = Span_List(SNode).B_Section.A_B
        Else
            tDam_B = Span_List(SNode + 1).B_Section.A_B
        End If
        A_Bar_Capa = Bar_Capacity(Return_BarCapacity_ID_by_B(tDam_B))

        If Loc = 1 Then
            If SType = 1 Then
                For i = 1 To Bar_Main_Top_Num
                    With Bar_Main_Top_List(i)
                        ' For type 1, the main top bar that covers span SNode is the one with
                        ' D_SNode < SNode <= E_ENode.
                        If SNode > .D_SNode And SNode <= .E_ENode Then
                            For j = 1 To A_Bar_Capa.F_Add_Top_Loc1_Quantity.Count - 1
                                Dim tx As Object
                                tx = A_Bar_Capa.F_Add_Top_Loc1_Quantity(j)
                                ' An option is listed when it plus that main count stays within
                                ' A_Capacity. Only the first covering main bar is used, and with
                                ' no covering main bar nothing is listed.
                                If tx + .C_Quantity <= A_Bar_Capa.A_Capacity Then
                                    frmBeam_Full.cboATB_Quantity.Items.Add(tx)

                                End If
                            Next
                            Exit For
                        End If
                    End With
                Next

            Else
                For i = 1 To Bar_Main_Top_Num
                    With Bar_Main_Top_List(i)
                        ' For type 2, the main top bar that covers span SNode+1 is the one with
                        ' D_SNode <= SNode < E_ENode.
                        If SNode >= .D_SNode And SNode < Bar_Main_Top_List(i).E_ENode Then
                            For j = 1 To A_Bar_Capa.F_Add_Top_Loc1_Quantity.Count - 1
                                Dim tx As Object
                                tx = A_Bar_Capa.F_Add_Top_Loc1_Quantity(j)
                                If tx + .C_Quantity <= A_Bar_Capa.A_Capacity Then
                                    frmBeam_Full.cboATB_Quantity.Items.Add(tx)

                                End If
                            Next
                            Exit For
                        End If
                    End With
                Next
            End If
        Else

            ' Other layers list every nonzero layer-2 option.
            For i = 1 To A_Bar_Capa.G_Add_Top_Loc2_Quantity.Count - 1
                frmBeam_Full.cboATB_Quantity.Items.Add(A_Bar_Capa.G_Add_Top_Loc2_Quantity(i))
            Next

        End If

        ' With an empty list this sets SelectedIndex to -1, which clears the selection.
        frmBeam_Full.cboATB_Quantity.SelectedIndex = frmBeam_Full.cboATB_Quantity.Items.Count - 1
        ' The quantity of the last entry in Bar_Add_Top_List is then tried as the selection; any
        ' exception is caught and ignored.
        Try
            frmBeam_Full.cboATB_Quantity.SelectedItem = Bar_Add_Top_List(Bar_Add_Top_Num).C_Quantity
        Catch ex As Exception

        End Try

    End Sub
    Sub Select_Bar_Add_Top(ByVal Bar_ID)
        Dim A_Bar As Bar_Add_Info
        A_Bar = Bar_Add_Top_List(Bar_ID)
        SYS_Load_File_Status = True

        Form_Select_Combo_by_Item(frmBeam_Full.cboATB_Loc, A_Bar.D_Loc)
        Form_Select_Combo_by_Item(frmBeam_Full.cboATB_Fi, A_Bar.B_Fi)
        frmBeam_Full.cboATB_SNode.Items.Clear()
        frmBeam_Full.cboATB_SNode.Items.Add(A_Bar.E_SNode)
        frmBeam_Full.cboATB_SNode.SelectedIndex = 0

        frmBeam_Full.cboATB_SType.Items.Clear()
        frmBeam_Full.cboATB_SType.Items.Add(A_Bar.F_SType)
        frmBeam_Full.cboATB_SType.SelectedIndex = 0

        frmBeam_Full.cboATB_ENode.Items.Clear()
        frmBeam_Full.cboATB_ENode.Items.Add(A_Bar.G_ENode)
        frmBeam_Full.cboATB_ENode.SelectedIndex = 0


        frmBeam_Full.cboATB_EType.Items.Clear()
        frmBeam_Full.cboATB_EType.Items.Add(A_Bar.H_EType)
        frmBeam_Full.cboATB_EType.SelectedIndex = 0

        ' Each node and type combo holds only the stored value, and the quantity options are
        ' rebuilt from those four values before the stored quantity is selected.
        ReList_ATB_Quantity(A_Bar.D_Loc, A_Bar.E_SNode, A_Bar.F_SType, A_Bar.G_ENode, A_Bar.H_EType)

        Form_Select_Combo_by_Item(frmBeam_Full.cboATB_Quantity, A_Bar.C_Quantity)
        SYS_Load_File_Status = False
        frmBeam_Full.butATB_Add.Enabled = False

        Draw_Model()

    End Sub
    Sub Select_Bar_Add_Top_by_Support_ID(ByVal Sup_ID As Integer, ByVal Y As Decimal)
        'Sup_ID =0 Đầu dầm
        For i = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                ' A bar matches node Sup_ID when it starts at or before the node and ends at or
                ' after it; node 0 is the beam's first node.
                If .E_SNode <= Sup_ID And .G_ENode >= Sup_ID Then
                    Dim Dam_Y As Decimal = Span_List(.E_SNode + 1).B_Section.D_Dy
                    Dam_Y = Design_Doi_Toa_Do_Y(Dam_Y)
                    ' The converted D_Dy of the bar's first span picks layer 1 when it is above Y
                    ' and layer 2 when it is not. This is the opposite comparison from the bottom
                    ' version.
                    If (Dam_Y > Y And .D_Loc = 1) Or (Dam_Y <= Y And .D_Loc = 2) Then
                        frmBeam_Full.lstATB_Bar.SelectedIndex = i - 1
                        GoTo Break_i
                    End If
                End If
            End With
        Next
Break_i:
    End Sub
    Sub Return_Stirrup_Info(ByVal SpanID As Integer)
        Dim tStirrup As Stirrup_Info
        tStirrup = Stirrup_List(SpanID)
        ' Relist_STI_Type runs first, outside the flag, so that the type combo holds the names
        ' allowed for this span's capacity case before the stored type name is looked up.
        Relist_STI_Type(Span_List(SpanID).E_BarCapacity_ID)
        SYS_Load_File_Status = True

        With frmBeam_Full
            Form_Select_Combo_by_Item(.cboSTI_Fi, tStirrup.B_Fi)
            Form_Select_Combo_by_Item(.cboSTI_Distr_Type, Return_STI_Distr_Type_Name_by_ID(tStirrup.C_Distr_Type))
            .txtSTI_A1.Text = Stirrup_List(SpanID).D_A1
            ' A2 is written only for distribution type 2; for other types the box keeps its
            ' earlier text.
            If Stirrup_List(SpanID).C_Distr_Type = 2 Then
                .txtSTI_A2.Text = Stirrup_List(SpanID).E_A2
            End If
            Form_Select_Combo_by_Item(.cboSTI_Type, Return_STI_Type_Name_by_ID(Stirrup_List(SpanID).F_Type_ID))

        End With
        SYS_Load_File_Status = False
    End Sub

    Sub Relist_STI_Type(ByVal tBarCapa_ID As Integer)
        With frmBeam_Full.cboSTI_Type
            .Items.Clear()
            ' Lists the stirrup type names allowed for a capacity case. An ID outside 0 to 9
            ' leaves the combo empty.
            Select Case tBarCapa_ID
                Case 0
                    .Items.Add("Đai Móc")
                Case 1, 2
                    .Items.Add("Đai Đơn")
                Case 3, 4, 6, 7, 8, 9
                    .Items.Add("Đai Kép")
                    .Items.Add("Đai Lồng kín")
                    .Items.Add("Đai Lồng chữ U")
                    .Items.Add("Đai Móc")
                    .Items.Add("Đai Đơn")
                Case 5
                    .Items.Add("Đai Móc")
                    .Items.Add("Đai Đơn")
            End Select
        End With


    End Sub

    Sub ReList_SubPoint(ByVal SpanID As Integer)

        frmBeam_Full.lstSUB.Items.Clear()
        ' SubPoint_List is indexed by span and by position starting at 1. A span with no
        ' sub-points leaves the list empty and unselected.
        If Span_List(SpanID).D_SubPoint_Num > 0 Then
            For i = 1 To Span_List(SpanID).D_SubPoint_Num
                Dim tx As Decimal
                tx = SubPoint_List(SpanID, i).B_X
                Dim Item_Txt As String = ""
                ' Type 1 gets the "(DP):" tag and any other type gets "(TR):", followed by the X
                ' value.
                If SubPoint_List(SpanID, i).A_Type = 1 Then
                    Item_Txt = "(DP):     "
                Else
                    Item_Txt = "(TR):     "
                End If
                Item_Txt &= tx
                frmBeam_Full.lstSUB.Items.Add(Item_Txt)
            Next
            ' The last row is preselected.
            If frmBeam_Full.lstSUB.Items.Count > 0 Then
                frmBeam_Full.lstSUB.SelectedIndex = frmBeam_Full.lstSUB.Items.Count - 1
            End If
        End If
    End Sub
    Sub Return_SubPoint_Info(ByVal SubPoint_ID As Integer)
        SYS_Load_File_Status = True
        ' The sub-point is read from span SYS_Current_Span, not from a parameter, so the right
        ' span must be current before this is called.
        With SubPoint_List(SYS_Current_Span, SubPoint_ID)
            ' Type 1 sets one check control and any other type sets the other.
            If .A_Type = 1 Then
                frmBeam_Full.chkSUB_Type_Beam.Checked = True
            Else
                frmBeam_Full.chkSUB_Type_Pilar.Checked = True
            End If
            frmBeam_Full.txtSUB_X.Text = .B_X
            frmBeam_Full.txtSUB_Cx.Text = .C_Section.A_B
            frmBeam_Full.txtSUB_Dx.Text = .C_Section.C_Dx
            frmBeam_Full.txtSUB_H.Text = .C_Section.B_H
            frmBeam_Full.chkSUB_HasTypical.Checked = .D_Has_Typical
            If .D_Has_Typical = True Then
                frmBeam_Full.txtSUB_Bar_Num.Text = .F_Bar_Num
            End If
            If .E_Typical_Type = 1 Then
                frmBeam_Full.chkSUB_Type_Stirrup.Checked = True
            Else
                frmBeam_Full.chkSUB_Type_Hungbar.Checked = True
            End If
            frmBeam_Full.txtSUB_Bar_Num.Text = .F_Bar_Num
            Form_Select_Combo_by_Item(frmBeam_Full.cboSUB_Bar_Fi, .G_Bar_Fi)
            ' These two run last, while the flag is still raised, so they see the values just
            ' written.
            Form_Control_SUB_Type()
            Form_Control_SUB_Typical_Type()

        End With
        SYS_Load_File_Status = False
    End Sub
    Sub Beam_Full_Modify(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByVal Make_Copy As Boolean)
        Dim ReadB As Boolean
        ' Beam_Full_Open_Ex loads the beam and reports through ReadB. When ReadB is False, a
        ' message is shown and the method returns before General_Info or the form is touched.
        Beam_Full_Open_Ex(Plan_ID, Beam_ID, ReadB)
        If ReadB = False Then
            MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo!")
            Exit Sub
        End If

        General_Info = Plan_Beam_List(Plan_ID, Beam_ID)
        ' Editing in place sets the modify state; making a copy sets the new state instead.
        If Make_Copy = False Then
            SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_02_MOD
        Else
            SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW
        End If
        SYS_Load_File_Status = True

        frmBeam_Full.txtSPAN_Quantity.Text = Span_Num
        ' Span 1 on the geometry tab becomes current before its values are copied into the form.
        SYS_Tab_Section = SYS_ID_TAB_SECTION_01_GEOMETRY
        SYS_Current_Span = 1
        ' Return_Span_Info raises and lowers SYS_Load_File_Status itself, so the flag is already
        ' False when it returns.
        Return_Span_Info(SYS_Current_Span)
        SYS_Load_File_Status = False
        frmBeam_Full.tabMain.SelectedIndex = 0

        ' The model is drawn before the dialog opens, so it shows the loaded beam. ShowDialog then
        ' blocks until the dialog closes.
        Draw_Model()
        frmBeam_Full.ShowDialog()
    End Sub
    ''' <summary>
    ''' Same loading sequence as Beam_Full_Modify, but for the section editor, filling
    ''' frmBeam_Section from Beam_Section_Total_Info.
    ''' </summary>
    Sub Beam_Section_Modify(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByVal Make_Copy As Boolean)
        Dim ReadB As Boolean
        Beam_Section_Open_Ex(Plan_ID, Beam_ID, ReadB)

        If ReadB = False Then
            MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo!")
            Exit Sub
        End If

        General_Info = Plan_Beam_List(Plan_ID, Beam_ID)
        If Make_Copy = False Then
            SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_02_MOD
        Else
            SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW
        End If
        SYS_Load_File_Status = True

        With frmBeam_Section
            ' The three optional groups are unchecked first, so only those whose quantity is above
            ' zero end up checked below.
            .chkATM.Checked = False
            .chkATK.Checked = False
            .chkABK.Checked = False

            .txtName.Text = General_Info.A_Label.Trim
            .txtQuantity.Text = General_Info.C_Quantity
            .txtEL.Text = General_Info.D_EL

            If General_Info.E_Axis_Label.B_Enable = True Then
                .txtAxisLabel.Text = General_Info.E_Axis_Label.A_Axis_Label.Trim
            Else
                .txtAxisLabel.Text = ""
            End If
            ' A_SectionNum counts from 1 and the combo index from 0: 2 sections select index 1.
            .cboSectionNum.SelectedIndex = Beam_Section_Total_Info.A_SectionNum - 1
            .txtB.Text = Beam_Section_Total_Info.C_Section.A_B
            .txtH.Text = Beam_Section_Total_Info.C_Section.B_H
            .txtDx.Text = Beam_Section_Total_Info.C_Section.C_Dx
            .txtHF1.Text = Beam_Section_Total_Info.D_Slab.A_Left.B_Hf
            .txtCF1.Text = Beam_Section_Total_Info.D_Slab.A_Left.C_Cf
            .txtHF2.Text = Beam_Section_Total_Info.D_Slab.B_Right.B_Hf
            .txtCF2.Text = Beam_Section_Total_Info.D_Slab.B_Right.C_Cf

            .txtL.Text = Beam_Section_Total_Info.B_L


            Form_Select_Combo_by_Item(.cboSTI_Fi, Beam_Section_Total_Info.M_Stirrup.B_Fi)
            .txtSTI_A1.Text = Beam_Section_Total_Info.M_Stirrup.D_A1
            .txtSTI_A2.Text = Beam_Section_Total_Info.M_Stirrup.E_A2

            Form_Select_Combo_by_Item(.cboSTI_Type, Return_STI_Type_Name_by_ID(Beam_Section_Total_Info.M_Stirrup.F_Type_ID))

            Form_Select_Combo_by_Item(.cboMainTopFi, Beam_Section_Total_Info.E_Bar_Main_Top.B_Fi)
            Form_Select_Combo_by_Item(.cboMainTopQuantity, Beam_Section_Total_Info.E_Bar_Main_Top.C_Quantity)
            Form_Select_Combo_by_Item(.cboMainBottomFi, Beam_Section_Total_Info.F_Bar_Main_Bottom.B_Fi)
            Form_Select_Combo_by_Item(.cboMainBottomQuantity, Beam_Section_Total_Info.F_Bar_Main_Bottom.C_Quantity)

            ' Each optional group is checked and filled only when its quantity is positive;
            ' otherwise its combos keep their earlier values.
            If Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity > 0 Then
                .chkATM.Checked = True
                Form_Select_Combo_by_Item(.cboATM_Fi, Beam_Section_Total_Info.G_Bar_Add_Top_M.B_Fi)
                Form_Select_Combo_by_Item(.cboATM_Quantity, Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity)

            End If
            If Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity > 0 Then
                .chkATK.Checked = True
                Form_Select_Combo_by_Item(.cboATK_Fi, Beam_Section_Total_Info.H_Bar_Add_Top_K.B_Fi)
                Form_Select_Combo_by_Item(.cboATK_Quantity, Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity)
            End If
            If Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                .chkABK.Checked = True
                Form_Select_Combo_by_Item(.cboABK_Fi, Beam_Section_Total_Info.I_Bar_Add_Bottom_K.B_Fi)
                Form_Select_Combo_by_Item(.cboABK_Quantity, Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity)
            End If

        End With

        SYS_Load_File_Status = False
        frmBeam_Section.ShowDialog()
    End Sub
End Module
