' Draws the extra top reinforcement bars of a beam elevation into the drawing, taking one record
' at a time from molSYS_VAR.Bar_Add_Top_List and placing it relative to the origin (Xo, Yo). Each
' record is routed first by D_Loc (1, 2 or 3) and then by I_Shape.A_Type. A_Type 1 gives a
' straight run, 2 gives a run with one downturned leg whose end is chosen by I_Shape.I_L1, and 3
' gives legs at both ends, except under D_Loc 1, where it draws only a shortened run. How each end
' is finished depends on shared module state: the main top bars, the B_Status flags in
' Bar_Typical_Top_List, the node coordinates XL_Node and XR_Node, X_ClearSpan, Span_List and
' Span_Num. All of these must be filled before the call. Only the horizontal run of a bar carries
' strBarType and a key through XData; legs, arcs, ticks, leaders and labels are plain entities.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports vallavan.XData
Imports Autodesk.AutoCAD.Windows.Data
Imports System.Windows
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Module molDraw

    ''' <summary>
    ''' Adds entities to the drawing and returns nothing. Every I_Shape coordinate is relative and
    ''' gets shifted by Xo or Yo. Both Bar_Add_Top_List and Bar_Main_Top_List are read as 1-based,
    ''' from 1 up to their Num counts, so a count of zero draws nothing or skips a search.
    ''' </summary>
    Public Sub Draw_Bar_Add_Top(ByVal Xo As Double, ByVal Yo As Double)
        ''Phan Tam tren
        For i1 = 1 To molSYS_VAR.Bar_Add_Top_Num  ''Thep giao cat
            ' P1 is one bar record. strBarType joins quantity, diameter and label with &, and no
            ' separator is inserted, so the three values run straight together into the string
            ' stored with the run's XData.
            Dim P1 As BAR_ADD_INFO = molSYS_VAR.Bar_Add_Top_List(i1)
            Dim strBarType As String = P1.C_Quantity & P1.B_Fi & P1.A_Label
            ' Judging by how they are used below, B_X1 and C_X2 are the two ends of the horizontal
            ' run and D_Y1 is its level. E_Y2 and F_Y3 are the bottoms of the start leg and the
            ' end leg. Converting with CDec makes the later comparisons against the anchorage
            ' points happen in Decimal.
            Dim B_X1 As Decimal = CDec(Xo + P1.I_Shape.B_X1)
            Dim C_X2 As Decimal = CDec(Xo + P1.I_Shape.C_X2)
            Dim D_Y1 As Decimal = CDec(Yo + P1.I_Shape.D_Y1)
            Dim E_Y2 As Decimal = CDec(Yo + P1.I_Shape.E_Y2)
            Dim F_Y3 As Decimal = CDec(Yo + P1.I_Shape.F_Y3)
            ' D_Loc values other than 1, 2 and 3 draw nothing. The XData key passed with the run
            ' is 12 for D_Loc 1 and 13 for D_Loc 2 and 3.
            Select Case P1.D_Loc
                Case 1
                    Select Case P1.I_Shape.A_Type
                        Case 1   ''Thep ngang
                            ' The straight run spans the full length, B_X1 to C_X2, and is the
                            ' only entity of this bar that carries strBarType and key 12.
                            Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 12)
                            'Kiem tra thep giao cat day co bi bo khong?
                            Dim Bar_Add_Col As Boolean = False
                            ' The flag is set only when F_SType is 2 and some main top bar has a
                            ' D_SNode equal to this bar's E_SNode. The F_SType test does not
                            ' depend on P2, so for any other F_SType the start end is always
                            ' finished with a tick and a label.
                            For i2 = 1 To Bar_Main_Top_Num
                                Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                If (P1.E_SNode = P2.D_SNode And P1.F_SType = 2) Then
                                    Bar_Add_Col = True
                                    Exit For
                                End If
                            Next i2
                            ' The start tick is a short slanted line from the run's end, going 0.8
                            ' text heights inward and Ao1 down. With SYS_D_TextH_SM = 2.5 and
                            ' SYS_Bar_Ao1 = 30, it ends at (B_X1 + 2, D_Y1 - 30).
                            If Bar_Add_Col = False Then
                                'Ve goi dien dau thep
                                Add_Line(B_X1, D_Y1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, "LA.TC")
                                'Ghi So thanh thep
                                If P1.F_SType = 1 Then
                                    ' When F_SType is 1, the label goes above the run at D_Y1 +
                                    ' Ao1 + DB_H5. The last argument is True for the start end and
                                    ' False for the far end throughout D_Loc 1.
                                    Add_Bar_Label(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    ' The leader is vertical, at the tick's inner x. It rises from
                                    ' the tick's lower point past the run to the label point, so
                                    ' it always crosses the bar line.
                                    Add_Line(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    ' Any other F_SType puts the label below the tick instead, at
                                    ' 2.4 text heights under its lower point. With Ao1 = 30 and a
                                    ' text height of 2.5, that is D_Y1 - 36.
                                    Add_Bar_Label(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                            'Kiem tra thep giao dau day Co bi bo khong?
                            Bar_Add_Col = False
                            ' The flag was cleared just above, so the start search cannot leak
                            ' into this one. This search matches G_ENode against each main bar's
                            ' E_ENode, and only when H_EType is 2.
                            For i2 = 1 To Bar_Main_Top_Num
                                Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                If (P1.G_ENode = P2.E_ENode And P1.H_EType = 2) Then
                                    Bar_Add_Col = True
                                    Exit For
                                End If
                            Next i2
                            ' This mirrors the start end: the tick runs 0.8 text heights leftward
                            ' from C_X2 and Ao1 down, and H_EType chooses between a label above or
                            ' below.
                            If Bar_Add_Col = False Then
                                'Ve goi diem dau thep
                                Add_Line(C_X2, D_Y1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, "LA.TC")
                                'Ghi So thep
                                If P1.H_EType = 1 Then
                                    ' The end label takes False as its last argument. Its position
                                    ' and leader follow the same offsets as the start label.
                                    Add_Bar_Label(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    Add_Bar_Label(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                        ' For a bar with one leg, an I_L1 of 0 puts the downturned leg at the end
                        ' (C_X2). Any other value puts it at the start (B_X1), and the run is
                        ' shortened by Ao1 on that side to leave room for the bend.
                        Case 2  'Thep xien
                            'kiem tra thep xien co vuong goc?
                            If P1.I_Shape.I_L1 = 0 Then
                                'Ve thep chinh
                                Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 12)
                                'Kiem tra thep giao cat day Co bi bo khong?
                                Dim Bar_Add_Col As Boolean = False
                                ' The start end is checked exactly as for the straight bar,
                                ' including the F_SType = 2 condition.
                                For i2 = 1 To Bar_Main_Top_Num
                                    Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                    If (P1.E_SNode = P2.D_SNode And P1.F_SType = 2) Then
                                        Bar_Add_Col = True
                                        Exit For
                                    End If
                                Next i2
                                If Bar_Add_Col = False Then
                                    'Ve goi dien dau thep
                                    Add_Line(B_X1, D_Y1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, "LA.TC")
                                    'Ghi So thanh thep
                                    If P1.F_SType = 1 Then
                                        Add_Bar_Label(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                        Add_Line(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                    Else
                                        ' In this branch the below-run label sits only one text
                                        ' height under the tick's lower point, not 2.4 as in the
                                        ' straight case. The leader is shortened to match.
                                        Add_Bar_Label(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                        Add_Line(B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                    End If
                                End If
                                ' Flag reset before the end-side search; without it a start match
                                ' would suppress the leg.
                                Bar_Add_Col = False
                                ' This end search ignores H_EType. Any main top bar ending at the
                                ' same node suppresses the leg, the arc and the label. The run
                                ' still stops at C_X2 - Ao1, so in that case the bar ends Ao1
                                ' short, with no bend drawn.
                                For i2 = 1 To Bar_Main_Top_Num
                                    Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                    If (P1.G_ENode = P2.E_ENode) Then
                                        Bar_Add_Col = True
                                        Exit For
                                    End If
                                Next i2
                                If Bar_Add_Col = False Then
                                    ' The leg drops at x = C_X2 from D_Y1 - Ao1 down to F_Y3. The
                                    ' arc's centre lies Ao1 left of and Ao1 below the corner, so
                                    ' its radius Ao1 reaches both the leg's top and the run's end
                                    ' at C_X2 - Ao1.
                                    Add_Line(C_X2, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2, F_Y3, "LA.TC")
                                    Add_Arc(C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 0, 90, "LA.TC")
                                    'Ghi So thanh thep 
                                    Add_Bar_Label(C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    ' The leader runs from the leg's bottom up and to the right to
                                    ' the label point, at 0.8 text heights right of the leg and
                                    ' 1.6 text heights up.
                                    Add_Line(C_X2, F_Y3, C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            Else   'Thep xien khong vuong goc
                                'Ve thep chinh
                                Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 12)
                                'kiem tra Co bi bo o dau khong?
                                Dim Bar_Add_Col As Boolean = False
                                ' Here the leg is at the start, so the run begins at B_X1 + Ao1.
                                ' This search decides whether that leg, its arc and its label are
                                ' drawn at all.
                                For i2 = 1 To Bar_Main_Top_Num
                                    Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                    If (P1.E_SNode = P2.D_SNode And P1.F_SType = 2) Then
                                        Bar_Add_Col = True
                                        Exit For
                                    End If
                                Next i2
                                If Bar_Add_Col = False Then
                                    ' The start leg falls from D_Y1 - Ao1 to E_Y2 at x = B_X1. The
                                    ' arc is centred Ao1 right of and Ao1 below the corner and
                                    ' sweeps 90 to 180 to meet both the leg and the run.
                                    Add_Line(B_X1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1, E_Y2, "LA.TC")
                                    Add_Arc(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 90, 180, "LA.TC")
                                    'Ghi So thanh thep 
                                    Add_Bar_Label(B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    ' The leader goes from the leg's bottom up and to the left.
                                    ' The label takes True, as start-end labels do in D_Loc 1.
                                    Add_Line(B_X1, E_Y2, B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                                Bar_Add_Col = False
                                ' The far end has no leg in this branch, so it gets the same
                                ' tick-and-label treatment as the straight bar, with the H_EType =
                                ' 2 condition.
                                For i2 = 1 To Bar_Main_Top_Num
                                    Dim P2 As BAR_MAIN_INFO = molSYS_VAR.Bar_Main_Top_List(i2)
                                    If (P1.G_ENode = P2.E_ENode And P1.H_EType = 2) Then
                                        Bar_Add_Col = True
                                        Exit For
                                    End If
                                Next i2
                                ' The tick and the label are placed exactly as at the straight
                                ' bar's far end.
                                If Bar_Add_Col = False Then
                                    'Ve goi dien dau thep
                                    Add_Line(C_X2, D_Y1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, "LA.TC")
                                    'Ghi So thep
                                    If P1.H_EType = 1 Then
                                        Add_Bar_Label(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                        Add_Line(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 + molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                    Else
                                        Add_Bar_Label(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                        Add_Line(C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - molSYS_VAR.SYS_Bar_Ao1 - 2.4 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                    End If
                                End If
                            End If
                        ' Under D_Loc 1, type 3 draws only the run, trimmed by Ao1 at both ends.
                        ' It gets no legs, arcs, ticks or labels.
                        Case 3  'Thep Dai
                            'Ve thep chinh
                            Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 12)

                    End Select
                ' Under D_Loc 2, ends are not checked against the main top bars. Instead, the
                ' B_Status of the typical top bar at the neighbouring node decides whether the
                ' label is moved inward and marked with a stick.
                Case 2
                    Select Case P1.I_Shape.A_Type
                        Case 1   ''Thep ngang
                            '*** Ve tp long nhip
                            'Ve thep chinh
                            Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 13)
                            ' Bar_L1 is the inward distance from the run's end to the label point.
                            ' It stays 0, keeping the label at the end, unless the typical-bar
                            ' check below moves it.
                            Dim Bar_L1 As Decimal = 0
                            ' An E_SNode of 0 gets no start label. For any other value, the guard
                            ' keeps the Bar_Typical_Top_List and X_ClearSpan lookups starting from
                            ' index 1.
                            If P1.E_SNode > 0 Then ' kiem tra xem thep neo vao dau cot
                                If P1.F_SType = 1 Then
                                    '*Kiem tra xem thep bi bo phan mut cat day
                                    If Bar_Typical_Top_List(P1.E_SNode).B_Status = True Then
                                        ' The anchorage point is the node x, minus a third of the
                                        ' clear span passed through Round_50, plus the typical bar
                                        ' length, plus 5.2 text heights. Example: XL_Node = 6000,
                                        ' Round_50 gives 1800, SYS_Bar_Typical_Top_Len = 1500 and
                                        ' the text height is 2.5. That gives 6000 - 1800 + 1500 +
                                        ' 13 = 5713.
                                        Dim X_L_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XL_Node(P1.E_SNode)) - Round_50(X_ClearSpan(P1.E_SNode) / 3) + molSYS_VAR.SYS_Bar_Typical_Top_Len + 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        ' The label moves only when the anchorage point lies
                                        ' inside the run. With B_X1 = 5000, Bar_L1 = 713 and the
                                        ' stick goes at x = 5713. If the point is at or before
                                        ' B_X1, the label stays at the end with no stick.
                                        If X_L_Neo_ThucTe > B_X1 Then
                                            Bar_L1 = X_L_Neo_ThucTe - B_X1
                                            Add_Stick(B_X1 + Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' The label rises 2·Ao1 + DB_H5 above the run at the possibly
                                    ' shifted x. Unlike D_Loc 1, this start label passes False.
                                    Add_Bar_Label(B_X1 + Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(B_X1 + Bar_L1, D_Y1, B_X1 + Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    ' When F_SType is not 1, there is no typical-bar check. The
                                    ' label goes below and to the left of B_X1, with a slanted
                                    ' leader from the bar's end, and passes True.
                                    Add_Bar_Label(B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(B_X1, D_Y1, B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                            'Kiem tra thep co bi bo duoi dau cot?
                            Bar_L1 = 0
                            ' The test G_ENode < Span_Num keeps G_ENode + 1 a valid index into
                            ' Bar_Typical_Top_List and X_ClearSpan. It also means a bar ending at
                            ' the last node gets no end label.
                            If P1.G_ENode < Span_Num Then
                                If P1.H_EType = 1 Then '*** Kiem tra thep co bi bo bot duoi cot ngay canh khong
                                    If Bar_Typical_Top_List(P1.G_ENode + 1).B_Status Then
                                        ' This mirrors the start formula using the next span's
                                        ' clear span. Example: XR_Node = 6400, Round_50 gives
                                        ' 1800, length 1500, text height 2.5. That gives 6400 +
                                        ' 1800 - 1500 - 13 = 6687. With C_X2 = 7000, Bar_L1 = 313.
                                        Dim X_R_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XR_Node(P1.G_ENode)) + Round_50(X_ClearSpan(P1.G_ENode + 1) / 3) - molSYS_VAR.SYS_Bar_Typical_Top_Len - 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        ' The label is pulled back only when the anchorage point
                                        ' lies before C_X2. Otherwise Bar_L1 stays 0 and no stick
                                        ' is drawn.
                                        If X_R_Neo_ThucTe < C_X2 Then
                                            Bar_L1 = C_X2 - X_R_Neo_ThucTe
                                            Add_Stick(C_X2 - Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' Bar_L1 was reset to 0 just before this block, so a
                                    ' start-side offset cannot shift this end label. This end
                                    ' label passes True.
                                    Add_Bar_Label(C_X2 - Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(C_X2 - Bar_L1, D_Y1, C_X2 - Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    ' When H_EType is not 1, the label sits below and to the right
                                    ' of C_X2 with a slanted leader, and passes False.
                                    Add_Bar_Label(C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(C_X2, D_Y1, C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                        ' Bar_L1 is shared by both branches, but each branch uses it at only one
                        ' end, so no reset is needed between the ends.
                        Case 2  'Thep xien
                            'kiem tra thep xien co vuong goc?
                            Dim Bar_L1 As Decimal = 0
                            ' Unlike D_Loc 1, the leg, its arc and the shortened run are always
                            ' drawn here, whatever the main top bars hold.
                            If P1.I_Shape.I_L1 = 0 Then
                                'Ve thep chinh
                                Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 13)
                                ' The arc centre (C_X2 - Ao1, D_Y1 - Ao1) with radius Ao1 joins
                                ' the run's end to the top of the leg drawn on the next line.
                                Add_Arc(C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 0, 90, "LA.TC")
                                Add_Line(C_X2, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2, F_Y3, "LA.TC")
                                ' The start end has no F_SType test in this branch. Only E_SNode >
                                ' 0 and the typical bar's B_Status decide the label's placement.
                                If P1.E_SNode > 0 Then
                                    'Kiem tra thep co bi bo day ngay canh Cot
                                    If Bar_Typical_Top_List(P1.E_SNode).B_Status Then
                                        ' This uses the same anchorage formula and inside-the-run
                                        ' test as the straight bar at this location.
                                        Dim X_L_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XL_Node(P1.E_SNode)) - Round_50(X_ClearSpan(P1.E_SNode) / 3) + molSYS_VAR.SYS_Bar_Typical_Top_Len + 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_L_Neo_ThucTe > B_X1 Then
                                            Bar_L1 = X_L_Neo_ThucTe - B_X1
                                            Add_Stick(B_X1 + Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' The label sits 2·Ao1 + DB_H5 above the run, at B_X1 +
                                    ' Bar_L1.
                                    Add_Bar_Label(B_X1 + Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(B_X1 + Bar_L1, D_Y1, B_X1 + Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                End If
                                ' The end with the leg is labelled at the leg's bottom, 0.8 text
                                ' heights right and 1.6 up. No typical-bar check is made for it.
                                If P1.G_ENode < Span_Num Then 'Kiem tra thep day co bi bo?
                                    Add_Bar_Label(C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(C_X2, F_Y3, C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            Else   'Thep xien khong vuong goc
                                'Ve thep chinh
                                Add_Line(B_X1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1, E_Y2, "LA.TC")
                                ' The start leg and its arc are drawn before the run, which begins
                                ' at B_X1 + Ao1 and reaches C_X2 with key 13.
                                Add_Arc(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 90, 180, "LA.TC")
                                Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 13)
                                'kiem tra Co bi bo o dau khong?
                                If P1.E_SNode > 0 Then
                                    ' The start label goes at the bottom of the leg whenever
                                    ' E_SNode is above 0. It is not moved inward and gets no
                                    ' stick.
                                    Add_Bar_Label(B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(B_X1, E_Y2, B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                                'kiem tra Co bi bo duoi dau ko?
                                If P1.G_ENode < Span_Num Then
                                    ' The far end, which has no leg here, uses the same right-side
                                    ' anchorage check as the straight bar, so its label can move
                                    ' inward to C_X2 - Bar_L1.
                                    If Bar_Typical_Top_List(P1.G_ENode + 1).B_Status Then
                                        Dim X_R_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XR_Node(P1.G_ENode)) + Round_50(X_ClearSpan(P1.G_ENode + 1) / 3) - molSYS_VAR.SYS_Bar_Typical_Top_Len - 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_R_Neo_ThucTe < C_X2 Then
                                            Bar_L1 = C_X2 - X_R_Neo_ThucTe
                                            Add_Stick(C_X2 - Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' Bar_L1 is still 0 here unless the check above set it,
                                    ' because this branch never touched it at the start end.
                                    Add_Bar_Label(C_X2 - Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(C_X2 - Bar_L1, D_Y1, C_X2 - Bar_L1, D_Y1 + 2 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                End If
                            End If
                        ' Under D_Loc 2, type 3 is U-shaped: two legs, two arcs and a run trimmed
                        ' by Ao1 at each end. Only the leg bottoms are labelled, and only when the
                        ' node guards allow it.
                        Case 3
                            'Ve thep chinh
                            Add_Line(B_X1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1, E_Y2, "LA.TC")
                            Add_Arc(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 90, 180, "LA.TC")
                            Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 13)
                            Add_Arc(C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 0, 90, "LA.TC")
                            Add_Line(C_X2, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2, F_Y3, "LA.TC")
                            If P1.E_SNode > 0 Then
                                ' The start label sits up and to the left of the bottom of the
                                ' start leg, and passes True.
                                Add_Bar_Label(B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                Add_Line(B_X1, E_Y2, B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), E_Y2 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                            End If
                            If P1.G_ENode < Span_Num Then
                                ' The end label sits up and to the right of the bottom of the end
                                ' leg, and passes False. It is skipped at the last node.
                                Add_Bar_Label(C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                Add_Line(C_X2, F_Y3, C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), F_Y3 + 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                            End If
                            'Ket thuc ve thep Dai
                    End Select
                ' D_Loc 3 follows the same rules as D_Loc 2 and still reads Bar_Typical_Top_List.
                ' The differences are that raised labels sit 3·Ao1 + DB_H5 above the run, and bent
                ' bars place some labels from the node coordinates.
                Case 3   'Thep duoi
                    Select Case P1.I_Shape.A_Type
                        Case 1   ''Thep ngang
                            'Ve thep chinh
                            Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 13)
                            ' Bar_L1 starts at 0 so a label stays at the bar end unless the
                            ' anchorage check moves it.
                            Dim Bar_L1 As Decimal = 0
                            If P1.E_SNode > 0 Then ' kiem tra xem thep neo vao dau cot
                                If P1.F_SType = 1 Then
                                    If Bar_Typical_Top_List(P1.E_SNode).B_Status Then
                                        ' This is the same start anchorage formula as in D_Loc 2.
                                        ' Only the label height that follows differs.
                                        Dim X_L_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XL_Node(P1.E_SNode)) - Round_50(X_ClearSpan(P1.E_SNode) / 3) + molSYS_VAR.SYS_Bar_Typical_Top_Len + 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_L_Neo_ThucTe > B_X1 Then
                                            Bar_L1 = X_L_Neo_ThucTe - B_X1
                                            Add_Stick(B_X1 + Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' The raised label and its leader reach 3·Ao1 + DB_H5 above
                                    ' the run. With Ao1 = 30 and DB_H5 = 10, that is 100 above it.
                                    Add_Bar_Label(B_X1 + Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(B_X1 + Bar_L1, D_Y1, B_X1 + Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    ' The non-anchored start label hangs below and to the left of
                                    ' B_X1, as in D_Loc 2.
                                    Add_Bar_Label(B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(B_X1, D_Y1, B_X1 - 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                            ' The offset is reset so the start-side shift does not carry over to
                            ' the end label.
                            Bar_L1 = 0
                            If P1.G_ENode < Span_Num Then
                                If P1.H_EType = 1 Then
                                    If Bar_Typical_Top_List(P1.G_ENode + 1).B_Status Then
                                        ' The end anchorage formula mirrors D_Loc 2, using the
                                        ' next span's clear span and typical bar.
                                        Dim X_R_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XR_Node(P1.G_ENode)) + Round_50(X_ClearSpan(P1.G_ENode + 1) / 3) - molSYS_VAR.SYS_Bar_Typical_Top_Len - 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_R_Neo_ThucTe < C_X2 Then
                                            Bar_L1 = C_X2 - X_R_Neo_ThucTe
                                            Add_Stick(C_X2 - Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' The end label is raised by 3·Ao1 + DB_H5 at C_X2 - Bar_L1
                                    ' and passes True.
                                    Add_Bar_Label(C_X2 - Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(C_X2 - Bar_L1, D_Y1, C_X2 - Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                Else
                                    ' The non-anchored end label hangs below and to the right of
                                    ' C_X2.
                                    Add_Bar_Label(C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(C_X2, D_Y1, C_X2 + 0.8 * CDec(molSYS_VAR.SYS_D_TextH_SM), D_Y1 - 1.6 * CDec(molSYS_VAR.SYS_D_TextH_SM), "LA.KHAC")
                                End If
                            End If
                        Case 2  'Thep xien
                            ' Bar_L1 is shared by both branches; each branch sets it at only one
                            ' end.
                            Dim Bar_L1 As Decimal = 0
                            If P1.I_Shape.I_L1 = 0 Then
                                'Ve thep chinh
                                Add_Line_With_XData_And_Key(B_X1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 13)
                                Add_Arc(C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 0, 90, "LA.TC")
                                Add_Line(C_X2, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2, F_Y3, "LA.TC")
                                ' X_Label and Y_Label get no initial value. Both are assigned
                                ' before their first use further down.
                                Dim X_Label As Decimal
                                Dim Y_Label As Decimal
                                ' The start end uses the typical-bar anchorage check, as the
                                ' straight bar does.
                                If P1.E_SNode > 0 Then
                                    If Bar_Typical_Top_List(P1.E_SNode).B_Status Then
                                        Dim X_L_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XL_Node(P1.E_SNode)) - Round_50(X_ClearSpan(P1.E_SNode) / 3) + molSYS_VAR.SYS_Bar_Typical_Top_Len + 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_L_Neo_ThucTe > B_X1 Then
                                            Bar_L1 = X_L_Neo_ThucTe - B_X1
                                            Add_Stick(B_X1 + Bar_L1, D_Y1)
                                        End If
                                    End If
                                    Add_Bar_Label(B_X1 + Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                    Add_Line(B_X1 + Bar_L1, D_Y1, B_X1 + Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                End If
                                ' The end label is always drawn and is not guarded by Span_Num. It
                                ' is placed 4 text heights left of XL_Node(G_ENode), independent
                                ' of C_X2. With XL_Node = 6000 and a text height of 2.5, X_Label =
                                ' 5990.
                                X_Label = CDec(Xo + CDbl(XL_Node(P1.G_ENode)) - CDbl(4 * molSYS_VAR.SYS_D_TextH_SM))
                                Y_Label = D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5
                                'Them khoang 8 neu chieu cao tiet dien >= 700
                                If molSYS_VAR.Span_List(P1.G_ENode).B_Section.B_H >= 700 Then X_Label = CDec(Xo + CDbl(XL_Node(P1.G_ENode)) - CDbl(8 * molSYS_VAR.SYS_D_TextH_SM))
                                Add_Bar_Label(X_Label, Y_Label, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                ' The leader drops from the label to the run's level, and a stick
                                ' marks where it meets the bar.
                                Add_Line(X_Label, Y_Label, X_Label, D_Y1, "LA.KHAC")
                                Add_Stick(X_Label, D_Y1)
                            Else   'Thep xien khong vuong goc
                                'Ve thep chinh
                                Add_Line(B_X1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1, E_Y2, "LA.TC")
                                Add_Arc(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 90, 180, "LA.TC")
                                Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2, D_Y1, "LA.TC", strBarType, 13)
                                ' With the leg at the start, the start label is placed 4 text
                                ' heights right of XR_Node(E_SNode). It is drawn with no E_SNode >
                                ' 0 guard.
                                Dim X_Label As Decimal = CDec(Xo + CDbl(XR_Node(P1.E_SNode)) + CDbl(4 * molSYS_VAR.SYS_D_TextH_SM))
                                Dim Y_Label As Decimal = D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5
                                'Them khoang 8 neu chieu cao tiet dien >= 700
                                If molSYS_VAR.Span_List(P1.E_SNode + 1).B_Section.B_H >= 700 Then X_Label = CDec(Xo + CDbl(XR_Node(P1.E_SNode)) + CDbl(8 * molSYS_VAR.SYS_D_TextH_SM))
                                Add_Bar_Label(X_Label, Y_Label, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                                Add_Line(X_Label, Y_Label, X_Label, D_Y1, "LA.KHAC")
                                ' The stick marks where the start label's leader meets the run.
                                Add_Stick(X_Label, D_Y1)
                                ' The far end, which has no leg here, uses the usual right-side
                                ' anchorage check guarded by Span_Num.
                                If P1.G_ENode < Span_Num Then
                                    If Bar_Typical_Top_List(P1.G_ENode + 1).B_Status Then
                                        Dim X_R_Neo_ThucTe As Decimal = CDec(Xo + CDbl(XR_Node(P1.G_ENode)) + Round_50(X_ClearSpan(P1.G_ENode + 1) / 3) - molSYS_VAR.SYS_Bar_Typical_Top_Len - 5.2 * CDec(molSYS_VAR.SYS_D_TextH_SM))
                                        If X_R_Neo_ThucTe < C_X2 Then
                                            Bar_L1 = C_X2 - X_R_Neo_ThucTe
                                            Add_Stick(C_X2 - Bar_L1, D_Y1)
                                        End If
                                    End If
                                    ' The label is raised by 3·Ao1 + DB_H5 at C_X2 - Bar_L1 and
                                    ' passes True.
                                    Add_Bar_Label(C_X2 - Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                                    Add_Line(C_X2 - Bar_L1, D_Y1, C_X2 - Bar_L1, D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5, "LA.KHAC")
                                End If
                            End If
                        ' Under D_Loc 3, type 3 is U-shaped. Both labels are placed from node
                        ' coordinates rather than from the leg bottoms, and neither is guarded by
                        ' E_SNode or Span_Num.
                        Case 3
                            'Ve thep chinh
                            Add_Line(B_X1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, B_X1, E_Y2, "LA.TC")
                            Add_Arc(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 90, 180, "LA.TC")
                            Add_Line_With_XData_And_Key(B_X1 + molSYS_VAR.SYS_Bar_Ao1, D_Y1, C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1, "LA.TC", strBarType, 13)
                            Add_Arc(C_X2 - molSYS_VAR.SYS_Bar_Ao1, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, molSYS_VAR.SYS_Bar_Ao1, 0, 90, "LA.TC")
                            Add_Line(C_X2, D_Y1 - molSYS_VAR.SYS_Bar_Ao1, C_X2, F_Y3, "LA.TC")
                            ' The start label sits 4 text heights right of XR_Node(E_SNode), or 8
                            ' if the next span's B_H is 700 or more. Y_Label is 3·Ao1 + DB_H5
                            ' above the run.
                            Dim X_Label As Decimal = CDec(Xo + CDbl(XR_Node(P1.E_SNode)) + CDbl(4 * molSYS_VAR.SYS_D_TextH_SM))
                            Dim Y_Label As Decimal = D_Y1 + 3 * molSYS_VAR.SYS_Bar_Ao1 + molSYS_VAR.SYS_DB_H5
                            'Them khoang 8 neu chieu cao tiet dien >= 700
                            If molSYS_VAR.Span_List(P1.E_SNode + 1).B_Section.B_H >= 700 Then X_Label = CDec(Xo + CDbl(XR_Node(P1.E_SNode)) + CDbl(8 * molSYS_VAR.SYS_D_TextH_SM))
                            Add_Bar_Label(X_Label, Y_Label, P1.A_Label, P1.B_Fi, P1.C_Quantity, False)
                            Add_Line(X_Label, Y_Label, X_Label, D_Y1, "LA.KHAC")
                            ' The stick marks the start leader's meeting point with the run.
                            Add_Stick(X_Label, D_Y1)
                            ' The end label reuses Y_Label, so both labels sit at the same height.
                            ' X_Label is recomputed 4 text heights left of XL_Node(G_ENode), or 8
                            ' for a deep section.
                            X_Label = CDec(Xo + CDbl(XL_Node(P1.G_ENode)) - CDbl(4 * molSYS_VAR.SYS_D_TextH_SM))
                            If molSYS_VAR.Span_List(P1.G_ENode).B_Section.B_H >= 700 Then X_Label = CDec(Xo + CDbl(XL_Node(P1.G_ENode)) - CDbl(8 * molSYS_VAR.SYS_D_TextH_SM))
                            Add_Bar_Label(X_Label, Y_Label, P1.A_Label, P1.B_Fi, P1.C_Quantity, True)
                            Add_Line(X_Label, Y_Label, X_Label, D_Y1, "LA.KHAC")
                            ' The stick marks where the end label's leader meets the run.
                            Add_Stick(X_Label, D_Y1)
                    End Select
            End Select
        Next i1
    End Sub

End Module
