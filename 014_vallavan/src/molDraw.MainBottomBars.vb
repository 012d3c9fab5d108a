' Draws each bottom main bar from the shared Bar_Main_Bottom_List as lines and arcs offset from a
' base point, then adds a leader line and a label at its start and end. The shape type chooses the
' geometry: a straight bar, a bar with one bent leg, or a bar with legs at both ends. Y2 and Y3
' are the tops of the start and end legs. Each label comes from searching Bar_Add_Bottom_List for
' an added bar on the same node. A match gives a combined two-bar label and no match gives a
' single-bar label, so that list and its count must be filled before this runs.
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw


    ''' <summary>
    ''' Xo and Yo form the base point; every shape coordinate is added to them. For example, Xo =
    ''' 1000, B_X1 = 0 and C_X2 = 6000 give X1 = 1000 and X2 = 7000.
    ''' </summary>
    Public Sub Draw_Bar_Main_Bottom(Xo As Double, Yo As Double)
        Dim Bottom_Bar_Main_Info As Bar_Main_Info
        Dim S_Bar As String
        Dim X1, X2, Y1, Y2, Y3 As Decimal
        Dim Exist_Node As Boolean
        Dim i, j As Integer
        Dim Bottom_Bar_Add_Info As Bar_Add_Info


        ' The lists are read from index 1 through their counts, so index 0 is never used. A count
        ' of zero draws nothing.
        For i = 1 To Bar_Main_Bottom_Num
            Bottom_Bar_Main_Info = Bar_Main_Bottom_List(i)

            ' The & operator joins the string forms of quantity, diameter and label with no
            ' separator. This text goes onto the bar's main horizontal segment as extended data
            ' under key 21, so that segment is the one that identifies the bar.
            S_Bar = Bottom_Bar_Main_Info.C_Quantity & Bottom_Bar_Main_Info.B_Fi & Bottom_Bar_Main_Info.A_Label

            X1 = Xo + Bottom_Bar_Main_Info.F_Shape.B_X1
            X2 = Xo + Bottom_Bar_Main_Info.F_Shape.C_X2
            Y1 = Yo + Bottom_Bar_Main_Info.F_Shape.D_Y1
            Y2 = Yo + Bottom_Bar_Main_Info.F_Shape.E_Y2
            Y3 = Yo + Bottom_Bar_Main_Info.F_Shape.F_Y3

            ' Any shape type other than 1, 2 or 3 matches no Case, so that bar is skipped without
            ' any geometry or label.
            Select Case Bottom_Bar_Main_Info.F_Shape.A_Type
                Case 1 ' Straight_Bar
                    Add_Line_With_XData_And_Key(X1, Y1, X2, Y1, "LA.TC", S_Bar, 21)
                    Exist_Node = False
                    ' A start node of 0 means the bar gets no start label at all. Exist_Node is
                    ' still cleared first, so the end-label search starts from a known state.
                    If Bottom_Bar_Main_Info.D_SNode = 0 Then
                    Else
                        For j = 1 To Bar_Add_Bottom_Num
                            Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                            ' For a straight bar, an added bar only counts if it shares the start
                            ' node, has D_Loc = 1 and has F_SType = 2. The first match wins and
                            ' Exit For stops the search, so any later duplicates are ignored.
                            If Bottom_Bar_Main_Info.D_SNode = Bottom_Bar_Add_Info.E_SNode And Bottom_Bar_Add_Info.D_Loc = 1 And Bottom_Bar_Add_Info.F_SType = 2 Then
                                Add_Bar_Label_2(X1 - 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, True)
                                ' Every label sits 50 units outward and 100 units below its anchor
                                ' point, and a leader on layer LA.KHAC joins the two. With X1 =
                                ' 1000 and Y1 = 50, the label lands at (950, -50).
                                Add_Line(X1, Y1, X1 - 50, Y1 - 100, "LA.KHAC")
                                Exist_Node = True
                                Exit For
                            End If
                        Next
                        ' The single-bar label is the fallback when no added bar matched, so each
                        ' labelled end gets exactly one label.
                        If Not Exist_Node Then
                            Add_Bar_Label(X1 - 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, True)
                            Add_Line(X1, Y1, X1 - 50, Y1 - 100, "LA.KHAC")
                        End If
                    End If

                    ' An end node equal to Span_Num means the bar ends at the last node, and that
                    ' end gets no label. The search mirrors the start side but compares G_ENode
                    ' and H_EType instead of E_SNode and F_SType.
                    If Not Bottom_Bar_Main_Info.E_ENode = Span_Num Then
                        Exist_Node = False
                        For j = 1 To Bar_Add_Bottom_Num
                            Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                            If Bottom_Bar_Main_Info.E_ENode = Bottom_Bar_Add_Info.G_ENode And Bottom_Bar_Add_Info.D_Loc = 1 And Bottom_Bar_Add_Info.H_EType = 2 Then
                                Add_Bar_Label_2(X2 + 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, False)
                                Add_Line(X2, Y1, X2 + 50, Y1 - 100, "LA.KHAC")
                                Exist_Node = True
                                Exit For
                            End If
                        Next
                        If Not Exist_Node Then
                            Add_Bar_Label(X2 + 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, False)
                            Add_Line(X2, Y1, X2 + 50, Y1 - 100, "LA.KHAC")
                        End If
                    End If
                Case 2 ' Corner_Bar
                    ' When I_L1 is 0, the bent leg is at the end (X2); otherwise it is at the
                    ' start (X1). Unlike the straight case, these searches do not test F_SType or
                    ' H_EType; only the node and D_Loc = 1 are checked.
                    If Bottom_Bar_Main_Info.F_Shape.I_L1 = 0 Then
                        ' The horizontal segment stops SYS_Bar_Ao1 short of X2, which leaves room
                        ' for the bend.
                        Add_Line_With_XData_And_Key(X1, Y1, X2 - SYS_Bar_Ao1, Y1, "LA.TC", S_Bar, 21)
                        ' The arc centre is SYS_Bar_Ao1 left of X2 and SYS_Bar_Ao1 above Y1. With
                        ' that same radius, the arc touches both (X2 - SYS_Bar_Ao1, Y1) and (X2,
                        ' Y1 + SYS_Bar_Ao1), so it joins the horizontal segment to the vertical
                        ' leg.
                        Add_Arc(X2 - SYS_Bar_Ao1, Y1 + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                        ' The end leg rises from the top of the bend to Y3, so the end label below
                        ' is anchored at (X2, Y3) rather than on the horizontal line.
                        Add_Line(X2, Y1 + SYS_Bar_Ao1, X2, Y3, "LA.TC")
                        Exist_Node = False
                        If Bottom_Bar_Main_Info.D_SNode = 0 Then
                        Else
                            For j = 1 To Bar_Add_Bottom_Num
                                Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                                If Bottom_Bar_Main_Info.D_SNode = Bottom_Bar_Add_Info.E_SNode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                    Add_Bar_Label_2(X1 - 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, True)
                                    Add_Line(X1, Y1, X1 - 50, Y1 - 100, "LA.KHAC")
                                    Exist_Node = True
                                    Exit For
                                End If
                            Next
                            If Not Exist_Node Then
                                Add_Bar_Label(X1 - 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, True)
                                Add_Line(X1, Y1, X1 - 50, Y1 - 100, "LA.KHAC")
                            End If
                        End If
                        If Not Bottom_Bar_Main_Info.E_ENode = Span_Num Then
                            Exist_Node = False
                            For j = 1 To Bar_Add_Bottom_Num
                                Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                                If Bottom_Bar_Main_Info.E_ENode = Bottom_Bar_Add_Info.G_ENode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                    ' The end label hangs from the top of the vertical leg, at Y3
                                    ' - 100.
                                    Add_Bar_Label_2(X2 + 50, Y3 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, False)
                                    Add_Line(X2, Y3, X2 + 50, Y3 - 100, "LA.KHAC")
                                    Exist_Node = True
                                    Exit For
                                End If
                            Next
                            If Not Exist_Node Then
                                Add_Bar_Label(X2 + 50, Y3 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, False)
                                Add_Line(X2, Y3, X2 + 50, Y3 - 100, "LA.KHAC")
                            End If

                        End If
                    Else
                        ' This mirrors the other branch: the horizontal segment starts SYS_Bar_Ao1
                        ' after X1, and the leg is drawn at the start.
                        Add_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Y1, X2, Y1, "LA.TC", S_Bar, 21)
                        ' The centre is SYS_Bar_Ao1 right of X1 and SYS_Bar_Ao1 above Y1. This arc
                        ' links (X1, Y1 + SYS_Bar_Ao1) on the leg to (X1 + SYS_Bar_Ao1, Y1) on the
                        ' horizontal segment.
                        Add_Arc(X1 + SYS_Bar_Ao1, Y1 + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                        Add_Line(X1, Y1 + SYS_Bar_Ao1, X1, Y2, "LA.TC")
                        Exist_Node = False
                        If Bottom_Bar_Main_Info.D_SNode = 0 Then
                        Else
                            For j = 1 To Bar_Add_Bottom_Num
                                Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                                If Bottom_Bar_Main_Info.D_SNode = Bottom_Bar_Add_Info.E_SNode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                    ' The start label is anchored at the top of the start leg (X1,
                                    ' Y2). The end label below stays on the horizontal line at Y1
                                    ' because that end has no leg.
                                    Add_Bar_Label_2(X1 - 50, Y2 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, True)
                                    Add_Line(X1, Y2, X1 - 50, Y2 - 100, "LA.KHAC")
                                    Exist_Node = True
                                    Exit For
                                End If
                            Next
                            If Not Exist_Node Then
                                Add_Bar_Label(X1 - 50, Y2 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, True)
                                Add_Line(X1, Y2, X1 - 50, Y2 - 100, "LA.KHAC")
                            End If
                        End If

                        If Not Bottom_Bar_Main_Info.E_ENode = Span_Num Then
                            Exist_Node = False
                            For j = 1 To Bar_Add_Bottom_Num
                                Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                                If Bottom_Bar_Main_Info.E_ENode = Bottom_Bar_Add_Info.G_ENode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                    Add_Bar_Label_2(X2 + 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, False)
                                    Add_Line(X2, Y1, X2 + 50, Y1 - 100, "LA.KHAC")
                                    Exist_Node = True
                                    Exit For
                                End If
                            Next
                            If Not Exist_Node Then
                                Add_Bar_Label(X2 + 50, Y1 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, False)
                                Add_Line(X2, Y1, X2 + 50, Y1 - 100, "LA.KHAC")
                            End If
                        End If
                    End If


                Case 3 ' Strap_Bar
                    ' A strap bar combines both bends: a start leg up to Y2, a horizontal segment
                    ' shortened by SYS_Bar_Ao1 at each end, and an end leg up to Y3.
                    Add_Line(X1, Y1 + SYS_Bar_Ao1, X1, Y2, "LA.TC")
                    Add_Arc(X1 + SYS_Bar_Ao1, Y1 + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")

                    ' Only this middle segment carries the bar text, even though the bar is made
                    ' of five entities.
                    Add_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Y1, X2 - SYS_Bar_Ao1, Y1, "LA.TC", S_Bar, 21)
                    Add_Arc(X2 - SYS_Bar_Ao1, Y1 + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                    Add_Line(X2, Y1 + SYS_Bar_Ao1, X2, Y3, "LA.TC")


                    Exist_Node = False
                    If Bottom_Bar_Main_Info.D_SNode = 0 Then
                    Else
                        For j = 1 To Bar_Add_Bottom_Num
                            Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                            If Bottom_Bar_Main_Info.D_SNode = Bottom_Bar_Add_Info.E_SNode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                ' As with the corner bar, the start search checks only the node
                                ' and D_Loc, and the label hangs from the top of the start leg at
                                ' Y2.
                                Add_Bar_Label_2(X1 - 50, Y2 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, True)
                                Add_Line(X1, Y2, X1 - 50, Y2 - 100, "LA.KHAC")
                                Exist_Node = True
                                Exit For
                            End If
                        Next
                        If Not Exist_Node Then
                            Add_Bar_Label(X1 - 50, Y2 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, True)
                            Add_Line(X1, Y2, X1 - 50, Y2 - 100, "LA.KHAC")
                        End If
                    End If

                    If Not Bottom_Bar_Main_Info.E_ENode = Span_Num Then
                        Exist_Node = False
                        For j = 1 To Bar_Add_Bottom_Num
                            Bottom_Bar_Add_Info = Bar_Add_Bottom_List(j)
                            If Bottom_Bar_Main_Info.E_ENode = Bottom_Bar_Add_Info.G_ENode And Bottom_Bar_Add_Info.D_Loc = 1 Then
                                ' The end label hangs from the top of the end leg at Y3. It is
                                ' skipped when E_ENode equals Span_Num.
                                Add_Bar_Label_2(X2 + 50, Y3 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, Bottom_Bar_Add_Info.A_Label, Bottom_Bar_Add_Info.B_Fi, Bottom_Bar_Add_Info.C_Quantity, False)
                                Add_Line(X2, Y3, X2 + 50, Y3 - 100, "LA.KHAC")
                                Exist_Node = True
                                Exit For
                            End If
                        Next
                        If Not Exist_Node Then
                            Add_Bar_Label(X2 + 50, Y3 - 100, Bottom_Bar_Main_Info.A_Label, Bottom_Bar_Main_Info.B_Fi, Bottom_Bar_Main_Info.C_Quantity, False)
                            Add_Line(X2, Y3, X2 + 50, Y3 - 100, "LA.KHAC")
                        End If
                    End If

            End Select

        Next

    End Sub


End Module
