' Draws each additional bottom reinforcement bar of a beam elevation, placed relative to the
' origin (Xo, Yo), together with its hooks, end ticks, leader lines, bar labels and support
' dimensions. Draw_Bar_Add_Bottom reads the module-level arrays Bar_Add_Bottom_List,
' Bar_Main_Bottom_List, Support_List, Span_List, X_Node, XL_Node, XR_Node and X_ClearSpan, so
' these and their counts must be filled before it is called. Each bar is dispatched first on D_Loc
' (1, 2 or 3) and then on I_Shape.A_Type, and every branch emits its output through
' Add_Line_With_XData_And_Key, Add_Line, Add_Arc, Add_Bar_Label, Add_Stick and Add_DimX. How each
' bar end is annotated depends on F_SType or H_EType and, in several branches, on whether a main
' bottom bar or a neighbouring D_Loc 2 bar uses the same node.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math

Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.Runtime
Partial Module molDraw


    ''' <summary>
    ''' Walks the list from index 1 to Bar_Add_Bottom_Num, so a count of 0 draws nothing and index 0
    ''' is never drawn. The method only reads the shared lists and never writes them, so the output
    ''' for one bar does not depend on which bars were drawn before it.
    ''' </summary>
    Public Sub Draw_Bar_Add_Bottom(ByVal Xo As Double, ByVal Yo As Double)
        ' kt1 is declared once for the whole method but is reset to False right before each node
        ' search. Without that reset, a True left over from an earlier bar or the other end would
        ' suppress a hook.
        Dim kt1 As Boolean
        Dim c_label As String
        kt1 = False
        For x = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(x)
                ' The three fields are joined with no separator; if they hold 2, 16 and "5", the
                ' key text is "2165". The same string goes to every Add_Line_With_XData_And_Key
                ' call for this bar.
                c_label = .C_Quantity & .B_Fi & .A_Label
                Dim xl As Decimal
                Dim xr As Decimal
                Dim yt As Decimal
                Dim yb As Decimal
                Dim yb1 As Decimal
                ' All five values are absolute drawing coordinates made from the I_Shape offsets
                ' plus the origin. xl and xr bound the horizontal run, and yt is its level. yb is
                ' where the left vertical leg ends and yb1 is where the right leg ends; both legs
                ' start at yt + SYS_Bar_Ao1.
                xl = Xo + .I_Shape.B_X1
                xr = Xo + .I_Shape.C_X2
                yt = Yo + .I_Shape.D_Y1
                yb = Yo + .I_Shape.E_Y2
                yb1 = Yo + .I_Shape.F_Y3
                ' D_Loc 1 marks its ends with slanted ticks and short vertical leaders and keys
                ' the bar with 22. D_Loc 2 and 3 place their leaders from span and node geometry,
                ' add Add_Stick marks, and key the bar with 23.
                Select Case .D_Loc
                    Case Is = 1
                        'thanh thang bien
                        Select Case .I_Shape.A_Type
                            Case Is = 1 ' dang 1 doan thang
                                ' A straight bar has no hooks, so the keyed run covers the full xl
                                ' to xr range.
                                Add_Line_With_XData_And_Key(xl, yt, xr, yt, "LA.TC", c_label, 22)
                                '.  draw end left bar as dim for bar_add
                                Select Case .F_SType
                                    Case Is = 1 'beam end
                                        ' The tick runs from the bar end 0.8 text heights inward
                                        ' and SYS_Bar_Ao1 upward. With SYS_D_TextH_SM = 2.5 and
                                        ' SYS_Bar_Ao1 = 25, it goes from (xl, yt) to (xl + 2, yt +
                                        ' 25). The label and the leader then hang from that tick
                                        ' tip down to yt - SYS_Bar_Ao1 - SYS_DB_H6, below the bar.
                                        Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                        Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    Case Is = 2 'column end
                                        ' Searches the main bottom bars for one whose D_SNode
                                        ' equals this bar's E_SNode, and stops at the first match.
                                        ' When Bar_Main_Bottom_Num is 0 the loop body never runs
                                        ' and kt stays False, so the end is always marked.
                                        Dim i_add As Integer
                                        Dim kt As Boolean
                                        kt = False
                                        For i_add = 1 To Bar_Main_Bottom_Num
                                            If .E_SNode = Bar_Main_Bottom_List(i_add).D_SNode Then kt = True : Exit For
                                        Next
                                        ' The end is marked only when no main bottom bar starts at
                                        ' the same node. In that case the label goes above the
                                        ' bar, 1.6 text heights over the tick tip, instead of
                                        ' below it as in the beam-end and centre cases.
                                        If kt = False Then
                                            Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt + 1.6 * SYS_D_TextH_SM + SYS_Bar_Ao1, .A_Label, .B_Fi, .C_Quantity, False)
                                            Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt + 1.6 * SYS_D_TextH_SM + SYS_Bar_Ao1, "LA.KHAC")

                                        End If
                                    ' Draws the same geometry as the beam-end case; only the final
                                    ' Add_Bar_Label flag differs (False here, True there).
                                    Case Is = 3 'center
                                        Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                        Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                End Select
                                '.  draw end right bar
                                Select Case .H_EType
                                    ' The right-end cases mirror the left ones, subtracting the
                                    ' 0.8 text-height offset from xr instead of adding it to xl.
                                    ' The Add_Bar_Label flags are also swapped relative to the
                                    ' left end.
                                    Case Is = 1
                                        Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                        Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    Case Is = 2
                                        Dim i_add As Integer
                                        Dim kt As Boolean
                                        kt = False
                                        For i_add = 1 To Bar_Main_Bottom_Num
                                            ' The right end is matched against the E_ENode of each
                                            ' main bar, not its D_SNode, so only a main bar ending
                                            ' at G_ENode suppresses this end.
                                            If .G_ENode = Bar_Main_Bottom_List(i_add).E_ENode Then kt = True : Exit For
                                        Next
                                        If kt = False Then
                                            Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1 + 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, True)
                                            Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1 + 1.6 * SYS_D_TextH_SM, "LA.KHAC")

                                        End If
                                    Case Is = 3
                                        Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                        Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                End Select
                            ' For an L bar, I_Shape.I_L1 chooses the hook side. A value of 0 puts
                            ' the hook and vertical leg at xr, reaching yb1. Any other value puts
                            ' them at xl, reaching yb, and the keyed run is shortened by
                            ' SYS_Bar_Ao1 on the hooked side to leave room for the arc.
                            Case Is = 2
                                ' thanh chu 'L'
                                'thanh doc nhip banh 
                                If .I_Shape.I_L1 = 0 Then
                                    'thanh ngang ben trai
                                    Add_Line_With_XData_And_Key(xl, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 22)
                                    '.  draw end left bar as dim for bar_add
                                    Select Case .F_SType
                                        ' The start end of an L bar whose hook is on the right is
                                        ' marked exactly like a straight bar's start end, chosen
                                        ' by F_SType.
                                        Case Is = 1
                                            Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                            Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                        Case Is = 2
                                            Dim i_add As Integer
                                            Dim kt As Boolean
                                            kt = False
                                            For i_add = 1 To Bar_Main_Bottom_Num
                                                If .E_SNode = Bar_Main_Bottom_List(i_add).D_SNode Then kt = True : Exit For
                                            Next
                                            If kt = False Then
                                                Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                                Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt + 1.6 * SYS_D_TextH_SM + SYS_Bar_Ao1, .A_Label, .B_Fi, .C_Quantity, False)
                                                Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt + 1.6 * SYS_D_TextH_SM + SYS_Bar_Ao1, "LA.KHAC")
                                            End If
                                        Case Is = 3
                                            Add_Line(xl, yt, xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                            Add_Line(xl + 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xl + 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    End Select
                                    '.  draw end right bar
                                    kt1 = False
                                    ' The hooked right end is checked regardless of H_EType. If
                                    ' any main bottom bar ends at G_ENode, the leg, the arc and
                                    ' their label are all skipped, and the run simply stops
                                    ' SYS_Bar_Ao1 short of xr.
                                    For i_add = 1 To Bar_Main_Bottom_Num
                                        If .G_ENode = Bar_Main_Bottom_List(i_add).E_ENode Then kt1 = True : Exit For
                                    Next
                                    If kt1 = False Then
                                        Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                                        ' The arc's centre is SYS_Bar_Ao1 left of xr and
                                        ' SYS_Bar_Ao1 above yt, with radius SYS_Bar_Ao1. Its end
                                        ' points are therefore (xr - SYS_Bar_Ao1, yt), where the
                                        ' horizontal run ends, and (xr, yt + SYS_Bar_Ao1), where
                                        ' the vertical leg starts.
                                        Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                        ' The leader goes from the foot of the leg at (xr, yb1)
                                        ' outward by 0.8 text heights and down by 1.6 text
                                        ' heights. With SYS_D_TextH_SM = 2.5 that is (xr + 2, yb1
                                        ' - 4).
                                        Add_Bar_Label(xr + 0.8 * SYS_D_TextH_SM, yb1 - 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xr, yb1, xr + 0.8 * SYS_D_TextH_SM, yb1 - 1.6 * SYS_D_TextH_SM, "LA.KHAC")
                                    End If
                                Else
                                    'thanh ngang 
                                    Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr, yt, "LA.TC", c_label, 22)
                                    '.  draw end left bar as dim for bar_add
                                    kt1 = False
                                    ' This mirrors the right-hook case: a main bottom bar starting
                                    ' at E_SNode suppresses the left leg, its arc and its label.
                                    For i_add = 1 To Bar_Main_Bottom_Num
                                        If .E_SNode = Bar_Main_Bottom_List(i_add).D_SNode Then kt1 = True : Exit For
                                    Next
                                    If kt1 = False Then
                                        Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                        ' The centre is at (xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1),
                                        ' so the arc joins the leg top at (xl, yt + SYS_Bar_Ao1)
                                        ' to the run start at (xl + SYS_Bar_Ao1, yt).
                                        Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                        ' The label sits left of the leg foot (xl minus 0.8 text
                                        ' heights), pointing away from the bar.
                                        Add_Bar_Label(xl - 0.8 * SYS_D_TextH_SM, yb - 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xl, yb, xl - 0.8 * SYS_D_TextH_SM, yb - 1.6 * SYS_D_TextH_SM, "LA.KHAC")
                                    End If
                                    '.  draw end right bar
                                    Select Case .H_EType
                                        ' The straight right end of a left-hooked L bar uses the
                                        ' same three H_EType cases as the straight bar.
                                        Case Is = 1
                                            Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                            Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                        Case Is = 2
                                            Dim i_add As Integer
                                            Dim kt As Boolean
                                            kt = False
                                            For i_add = 1 To Bar_Main_Bottom_Num
                                                If .G_ENode = Bar_Main_Bottom_List(i_add).E_ENode Then kt = True : Exit For
                                            Next
                                            If kt = False Then
                                                Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                                Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1 + 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, True)
                                                Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1 + 1.6 * SYS_D_TextH_SM, "LA.KHAC")

                                            End If
                                        Case Is = 3
                                            Add_Line(xr, yt, xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, "LA.TC")
                                            Add_Bar_Label(xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                            Add_Line(xr - 0.8 * SYS_D_TextH_SM, yt + SYS_Bar_Ao1, xr - 0.8 * SYS_D_TextH_SM, yt - SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    End Select
                                End If
                            ' The reversed L has hooks at both ends, so the keyed run is shortened
                            ' by SYS_Bar_Ao1 at each end. Each hook depends only on the main-bar
                            ' node searches, not on F_SType or H_EType.
                            Case Is = 3
                                ' thanh 'L nguoc
                                Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 22)
                                ' The start hook is drawn with the same arc and leader geometry as
                                ' the left-hooked L case.
                                kt1 = False
                                For i_add = 1 To Bar_Main_Bottom_Num
                                    If .E_SNode = Bar_Main_Bottom_List(i_add).D_SNode Then kt1 = True : Exit For
                                Next
                                If kt1 = False Then
                                    Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                    Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                    Add_Bar_Label(xl - 0.8 * SYS_D_TextH_SM, yb - 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, True)
                                    Add_Line(xl, yb, xl - 0.8 * SYS_D_TextH_SM, yb - 1.6 * SYS_D_TextH_SM, "LA.KHAC")
                                End If
                                ' The end hook is drawn with the same arc and leader geometry as
                                ' the right-hooked L case.
                                kt1 = False
                                For i_add = 1 To Bar_Main_Bottom_Num
                                    If .G_ENode = Bar_Main_Bottom_List(i_add).E_ENode Then kt1 = True : Exit For
                                Next
                                If kt1 = False Then
                                    Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                                    Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                    Add_Bar_Label(xr + 0.8 * SYS_D_TextH_SM, yb1 - 1.6 * SYS_D_TextH_SM, .A_Label, .B_Fi, .C_Quantity, False)
                                    Add_Line(xr, yb1, xr + 0.8 * SYS_D_TextH_SM, yb1 - 1.6 * SYS_D_TextH_SM, "LA.KHAC")
                                End If
                        End Select
                        '.  draw end at supp
                        If .F_SType = 1 Then
                            ' Only supports with A_Type 1, 2 or 3 get a dimension; any other type
                            ' silently gets none. The dimension runs from xl to the start support
                            ' at Xo + X_Node - C_Dx + A_B. For example, X_Node 3000, C_Dx 150 and
                            ' A_B 300 give Xo + 3150. It is lifted one text height plus
                            ' SYS_Bar_Ao1 above the bar so it clears the upward ticks.
                            Select Case Support_List(.E_SNode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(xl, Xo + X_Node(.E_SNode) - Support_List(.E_SNode).B_Section.C_Dx + Support_List(.E_SNode).B_Section.A_B, yt + SYS_D_TextH_SM + SYS_Bar_Ao1, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                        If .H_EType = 1 Then
                            Select Case Support_List(.G_ENode).A_Type
                                Case 1, 2, 3
                                    ' The end-side target omits A_B and measures to Xo +
                                    ' X_Node(G_ENode) - C_Dx. With X_Node 9000 and C_Dx 150, that
                                    ' is Xo + 8850.
                                    Add_DimX(xr, Xo + X_Node(.G_ENode) - Support_List(.G_ENode).B_Section.C_Dx, yt + SYS_D_TextH_SM + SYS_Bar_Ao1, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                        '**************************************************
                    Case Is = 2
                        ' D_Loc 2 draws no slanted ticks. Its ends get vertical leaders with
                        ' Add_Stick marks, or no annotation at all when a guard fails.
                        Select Case .I_Shape.A_Type
                            Case Is = 1
                                'thanh nga
                                Add_Line_With_XData_And_Key(xl, yt, xr, yt, "LA.TC", c_label, 23)
                                Select Case .F_SType
                                    Case Is = 1, 3
                                        Dim xl1 As Decimal
                                        ' The leader sits a quarter of the adjacent clear span in
                                        ' from the node, less 100. If X_ClearSpan(E_SNode + 1) is
                                        ' 6000 and Round_50 returns 1500 for 6000 / 4, then xl1 =
                                        ' Xo + XR_Node(E_SNode) + 1400.
                                        xl1 = Xo + XR_Node(.E_SNode) + Round_50(X_ClearSpan(.E_SNode + 1) / 4) - 100
                                        ' The label and leader drop 2 * SYS_Bar_Ao1 + SYS_DB_H6
                                        ' below the bar, twice the tick lift used in D_Loc 1.
                                        Add_Bar_Label(xl1, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xl1, yt, xl1, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                        Add_Stick(xl1, yt)
                                    Case Is = 2
                                        ' E_SNode = 0 skips the column-end annotation entirely,
                                        ' because XR_Node and Span_List are then read only for
                                        ' inner nodes.
                                        If .E_SNode > 0 Then
                                            ' The label level is Yo + D_Dy - B_H - SYS_DB_H6 of
                                            ' span E_SNode + 1. With D_Dy 0, B_H 500 and SYS_DB_H6
                                            ' 200, the label sits at Yo - 700. The leader and the
                                            ' stick are placed 4 text heights right of XR_Node.
                                            Add_Bar_Label(Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM, Yo + (Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H) - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                            Add_Line(Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM, yt, Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM, Yo + (Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H) - SYS_DB_H6, "LA.KHAC")
                                            Add_Stick(Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM, yt)
                                        End If
                                End Select
                                Select Case .H_EType
                                    Case Is = 1, 3
                                        Dim xr1 As Decimal
                                        ' This mirrors xl1: a quarter of X_ClearSpan(G_ENode) in
                                        ' from XL_Node(G_ENode), plus 100. With a rounded quarter
                                        ' of 1500, that gives XL_Node - 1400.
                                        xr1 = Xo + XL_Node(.G_ENode) - Round_50(X_ClearSpan(.G_ENode) / 4) + 100
                                        Add_Bar_Label(xr1, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xr1, yt, xr1, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                        Add_Stick(xr1, yt)
                                    Case Is = 2
                                        ' The guard is G_ENode < Span_Num, so a column end at the
                                        ' last node gets no annotation. The label level still
                                        ' comes from span E_SNode + 1, so both ends share one
                                        ' label row.
                                        If .G_ENode < Span_Num Then
                                            Add_Bar_Label(Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                            Add_Line(Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM, yt, Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, "LA.KHAC")
                                            Add_Stick(Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM, yt)
                                        End If
                                End Select
                            Case Is = 2
                                ' In D_Loc 2 the L bar's hook, arc and leg are always drawn; no
                                ' main-bar node search is made here.
                                If .I_Shape.I_L1 = 0 Then
                                    ' thanh'L' 'thanh doc nhip banh'
                                    'thahn ngang ben trai
                                    Add_Line_With_XData_And_Key(xl, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 23)
                                    Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                    Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                                    'draw end left bar
                                    If .E_SNode > 0 Or .F_SType = 1 Then
                                        Dim x1 As Decimal
                                        x1 = Xo + XR_Node(.E_SNode) + Round_50(X_ClearSpan(.E_SNode + 1) / 4) - 100
                                        Add_Bar_Label(x1, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(x1, yt, x1, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, "LA.KHAC")
                                        Add_Stick(x1, yt)
                                    End If
                                    ' The hooked end is annotated at any inner end node, or when
                                    ' H_EType is 1 at the last node.
                                    If .G_ENode < Span_Num Or .H_EType = 1 Then
                                        ' The leader offsets 50 and 100 are fixed drawing units
                                        ' and, unlike most offsets here, are not scaled by
                                        ' SYS_D_TextH_SM.
                                        Add_Bar_Label(xr + 50, yb1 - 100, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xr, yb1, xr + 50, yb1 - 100, "LA.KHAC")
                                    End If
                                Else
                                    'thahn doc nhip keo
                                    'thanh doc ben trai
                                    Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                    ' The arc and the shortened run mirror the left-hook geometry
                                    ' used under D_Loc 1.
                                    Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                    'thahn ngang ben phai
                                    Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr, yt, "LA.TC", c_label, 23)
                                    'draw end left bar
                                    If .E_SNode > 0 Or .F_SType = 1 Then
                                        ' This is the same fixed 50 by 100 leader, mirrored to the
                                        ' left of the leg foot.
                                        Add_Bar_Label(xl - 50, yb - 100, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xl, yb, xl - 50, yb - 100, "LA.KHAC")
                                    End If
                                    If .G_ENode < Span_Num Or .H_EType = 1 Then
                                        Dim x1 As Decimal
                                        ' The end leader uses the mirrored quarter-span formula,
                                        ' XL_Node(G_ENode) minus the rounded quarter plus 100.
                                        x1 = Xo + XL_Node(.G_ENode) - Round_50(X_ClearSpan(.G_ENode) / 4) + 100
                                        Add_Bar_Label(x1, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(x1, yt, x1, Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6, "LA.KHAC")
                                        Add_Stick(x1, yt)
                                    End If
                                End If
                            Case Is = 3 ' thanh 'L' nguoc
                                ' In D_Loc 2 the reversed L is drawn as geometry only, with no
                                ' labels, leaders or sticks. Only the support dimensions below may
                                ' annotate it.
                                Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 23)
                                Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                        End Select
                        '.  draw end at supp
                        If .F_SType = 1 Then
                            ' Same support dimensions as D_Loc 1, but raised only one text height
                            ' above the bar, since no upward ticks are drawn here.
                            Select Case Support_List(.E_SNode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(xl, Xo + X_Node(.E_SNode) - Support_List(.E_SNode).B_Section.C_Dx + Support_List(.E_SNode).B_Section.A_B, yt + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                        If .H_EType = 1 Then
                            Select Case Support_List(.G_ENode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(xr, Xo + X_Node(.G_ENode) - Support_List(.G_ENode).B_Section.C_Dx, yt + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                    Case Is = 3
                        ' Finds the D_Loc 2 bars that share this bar's start node (i_left) and end
                        ' node (i_right). There is no Exit For, so the last match in list order
                        ' wins, and 0 means none was found.
                        Dim i_left As Integer = 0
                        Dim i_right As Integer = 0
                        Dim i_bot As Integer
                        For i_bot = 1 To Bar_Add_Bottom_Num
                            If Bar_Add_Bottom_List(i_bot).D_Loc = 2 Then
                                If Bar_Add_Bottom_List(i_bot).E_SNode = .E_SNode Then i_left = i_bot
                                If Bar_Add_Bottom_List(i_bot).G_ENode = .G_ENode Then i_right = i_bot
                            End If
                        Next
                        Select Case .I_Shape.A_Type
                            Case Is = 1
                                Add_Line_With_XData_And_Key(xl, yt, xr, yt, "LA.TC", c_label, 23)
                                Select Case .F_SType
                                    Case Is = 1
                                        ' A beam-type start places the label and leader directly
                                        ' at xl, with no stick.
                                        Add_Bar_Label(xl, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xl, yt, xl, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    Case Is = 2, 3
                                        Dim xs As Decimal = 0
                                        ' The label row comes from the section of span E_SNode +
                                        ' 1, as in D_Loc 2.
                                        Dim ys As Decimal = Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                        ' And binds before Or, so this reads i_left = 0 Or
                                        ' (E_SNode = 0 And the left neighbour's F_SType <> 3).
                                        ' When the test holds, the leader sits 4 text heights
                                        ' right of XR_Node.
                                        If i_left = 0 Or .E_SNode = 0 And Not Bar_Add_Bottom_List(i_left).F_SType = 3 Then
                                            xs = Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM
                                        Else
                                            ' Otherwise the leader shifts further in, to 9.44 text
                                            ' heights, which is 23.6 instead of 10 when
                                            ' SYS_D_TextH_SM is 2.5. This moves it past the
                                            ' matching D_Loc 2 bar's leader at the same node.
                                            xs = Xo + XR_Node(.E_SNode) + 9.44 * SYS_D_TextH_SM
                                        End If
                                        Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, False)
                                        Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                        Add_Stick(xs, yt)
                                End Select
                                Select Case .H_EType
                                    Case Is = 1
                                        ' A beam-type end places the label and leader directly at
                                        ' xr, with no stick.
                                        Add_Bar_Label(xr, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xr, yt, xr, yt - 2 * SYS_Bar_Ao1 - SYS_DB_H6, "LA.KHAC")
                                    Case Is = 2, 3
                                        Dim xe As Decimal = 0
                                        Dim ye As Decimal = Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                        ' This mirrors the start rule: i_right = 0 Or (G_ENode =
                                        ' Span_Num And the right neighbour's H_EType <> 3) keeps
                                        ' the short 4 text-height offset.
                                        If i_right = 0 Or .G_ENode = Span_Num And Not Bar_Add_Bottom_List(i_right).H_EType = 3 Then
                                            xe = Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM
                                        Else
                                            xe = Xo + XL_Node(.G_ENode) - 9.44 * SYS_D_TextH_SM
                                        End If
                                        Add_Bar_Label(xe, ye, .A_Label, .B_Fi, .C_Quantity, True)
                                        Add_Line(xe, yt, xe, ye, "LA.KHAC")
                                        Add_Stick(xe, yt)
                                End Select
                            Case Is = 2
                                If .I_Shape.I_L1 = 0 Then
                                    Add_Line_With_XData_And_Key(xl, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 23)
                                    Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                    Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                                    Dim xs As Decimal = 0
                                    Dim ys As Decimal = Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                    ' For a beam-type start the leader stands at xl without a
                                    ' stick. Otherwise it uses the same 4 or 9.44 text-height
                                    ' rule, and a stick is added.
                                    If .F_SType = 1 Then
                                        xs = xl
                                    Else
                                        If i_left = 0 Or .E_SNode = 0 And Not Bar_Add_Bottom_List(i_left).F_SType = 3 Then
                                            xs = Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM
                                        Else
                                            xs = Xo + XR_Node(.E_SNode) + 9.44 * SYS_D_TextH_SM
                                        End If
                                        Add_Stick(xs, yt)
                                    End If
                                    Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, False)
                                    Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                    ' The end at the hook always gets a leader and a stick 4 text
                                    ' heights left of XL_Node(G_ENode), whatever H_EType or
                                    ' i_right is.
                                    xs = Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM
                                    Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, True)
                                    Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                    Add_Stick(xs, yt)
                                Else
                                    Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                    Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                    Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr, yt, "LA.TC", c_label, 23)
                                    ' With the hook on the left, the start leader is always at the
                                    ' short 4 text-height offset; only the end side applies the
                                    ' neighbour rule.
                                    Dim xs As Decimal = Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM
                                    Dim ys As Decimal = Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                    Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, False)
                                    Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                    Add_Stick(xs, yt)
                                    ' This is the same neighbour rule as the straight bar's end.
                                    If i_right = 0 Or .G_ENode = Span_Num And Not Bar_Add_Bottom_List(i_right).H_EType = 3 Then
                                        xs = Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM
                                    Else
                                        xs = Xo + XL_Node(.G_ENode) - 9.44 * SYS_D_TextH_SM
                                    End If
                                    Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, True)
                                    Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                    Add_Stick(xs, yt)
                                End If
                            ' Both ends are hooked, and both leaders use the fixed 4 text-height
                            ' offsets from the node faces, with no neighbour check.
                            Case Is = 3
                                Add_Line(xl, yt + SYS_Bar_Ao1, xl, yb, "LA.TC")
                                Add_Arc(xl + SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 180, 270, "LA.TC")
                                Add_Line_With_XData_And_Key(xl + SYS_Bar_Ao1, yt, xr - SYS_Bar_Ao1, yt, "LA.TC", c_label, 23)
                                Add_Arc(xr - SYS_Bar_Ao1, yt + SYS_Bar_Ao1, SYS_Bar_Ao1, 270, 360, "LA.TC")
                                Add_Line(xr, yt + SYS_Bar_Ao1, xr, yb1, "LA.TC")
                                Dim xs As Decimal = Xo + XR_Node(.E_SNode) + 4 * SYS_D_TextH_SM
                                Dim ys As Decimal = Yo + Span_List(.E_SNode + 1).B_Section.D_Dy - Span_List(.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, False)
                                Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                Add_Stick(xs, yt)
                                xs = Xo + XL_Node(.G_ENode) - 4 * SYS_D_TextH_SM
                                Add_Bar_Label(xs, ys, .A_Label, .B_Fi, .C_Quantity, True)
                                Add_Line(xs, yt, xs, ys, "LA.KHAC")
                                Add_Stick(xs, yt)
                        End Select
                        '.  draw end at supp
                        If .F_SType = 1 Then
                            ' These are the same support dimensions as in D_Loc 2, one text height
                            ' above the bar, for support types 1 to 3 only.
                            Select Case Support_List(.E_SNode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(xl, Xo + X_Node(.E_SNode) - Support_List(.E_SNode).B_Section.C_Dx + Support_List(.E_SNode).B_Section.A_B, yt + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                        ' The end-side dimension again measures to X_Node - C_Dx, without A_B.
                        If .H_EType = 1 Then
                            Select Case Support_List(.G_ENode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(xr, Xo + X_Node(.G_ENode) - Support_List(.G_ENode).B_Section.C_Dx, yt + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                End Select
            End With
        Next
    End Sub
End Module
