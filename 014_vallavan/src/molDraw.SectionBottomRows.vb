' Draws the reinforcement of a beam cross-section for three bar rows: a second top row, the first
' bottom row and a second bottom row. Each routine scales the section by SYS_Draw_Scale_factor and
' insets the outermost bar positions X1 and X2 by SYS_Bar_Ao1 plus SYS_Bar_Ao2. It then places bar
' nodes with leader lines at the row height dY and draws a horizontal leader on layer "LA.KHAC"
' that starts left of the section. The quantity-and-diameter text goes above that leader and the
' bar number labels further left. Xo is the section's horizontal centre and Yo its top edge, so
' the top row is measured down from Yo and the bottom rows up from Yo - H_d. The slots that get a
' node are chosen by the capacity ID, and for the first bottom row also by the bar quantity.
Partial Module molDraw
    ''' <summary>
    ''' Draws the second top row only when its quantity is positive. Only capacity IDs 3 and 4 get
    ''' interior nodes and a leader line; any other ID still gets the text and labels.
    ''' </summary>
    Public Sub Draw_Section_Bar_T_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, _
                            ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim B_d As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H_d As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' The second top row is read from A_Top.E_TBar.
        Dim tBarInfo As Bar_Info = tBar.A_Top.E_TBar                            'truong hop khai norlazo 2 hang cot thep

        ' X1 and X2 are the centres of the outermost bar slots, each edge inset by both cover
        ' values; for example B_d 300, Xo 0 and covers 25 and 10 give X1 -115 and X2 115.
        Dim X1 As Decimal = Xo - B_d / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + B_d / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' The top row sits the combined cover below the top edge Yo.
        Dim dY As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' A positive shift puts the leader above the row, by the cover plus 3.2 small text
        ' heights.
        Dim YTextShift As Decimal = (SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM)
        ' The leader starts 7 small text heights left of the section's left edge, leaving room for
        ' the text and the labels further left.
        Dim X1Text As Decimal = Xo - B_d / 2 - 7 * SYS_D_TextH_SM
        Dim BarCapa_Info As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim dX As Decimal = 0
        'draw nodes
        If BarCapa_Info.A_Capacity > 1 Then dX = (X2 - X1) / (BarCapa_Info.A_Capacity - 1)

        If tBarInfo.C_Quantity > 0 Then
            Select Case tBarCapa_ID
                Case 3          'truong hop 2 thang
                    ' ID 3 uses only the two interior positions, 2 and 3 of 4, so the end slots
                    ' get no node from this row.
                    Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 4)
                    Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 4)
                    ' The leader ends half the shift short of X1 + 2*dX, the third slot; with dX
                    ' 76.67 and shift 50 it stops at -115 + 153.33 - 25 = 13.33.
                    Add_Line(X1Text, dY + YTextShift, X1 + 2 * dX - 0.5 * YTextShift, dY + YTextShift, "LA.KHAC")
                Case 4          'truong hop 3 thanh
                    ' ID 4 takes alternate interior positions, 2 and 4 of 5, and its leader runs
                    ' toward the fourth slot at X1 + 3*dX.
                    Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 5)
                    Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 5)
                    Add_Line(X1Text, dY + YTextShift, X1 + 3 * dX - 0.5 * YTextShift, dY + YTextShift, "LA.KHAC")
            End Select
            ' The text reads quantity, then the %%c CAD control code for the diameter sign, then
            ' the diameter, and sits 0.32 text heights above the leader, just inside its left end.
            Add_Text_L_SMText(X1Text + 0.4 * SYS_D_TextH_SM, dY + YTextShift + 0.32 * SYS_D_TextH_SM, tBarInfo.C_Quantity & "%%c" & tBarInfo.B_Fi)
            For i As Integer = 0 To tBarInfo.A_Label.Count - 1
                ' Labels step leftward from the leader start: i = 0 sits one text height left of
                ' X1Text, i = 1 three heights left, and so on in steps of two heights.
                Dim X_SoThep As Decimal = X1Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
                Add_SoThep(X_SoThep, dY + YTextShift, tBarInfo.A_Label(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the first bottom row. The end nodes are always drawn, then interior nodes chosen by
    ''' both capacity ID and quantity, then the leader, text and labels.
    ''' </summary>
    Public Sub Draw_Section_Bar_I_Bottom(ByVal Xo As Decimal, ByVal Yo As Decimal, _
                            ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim B_d As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H_d As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' The first bottom row is read from B_Bottom.A_IBar.
        Dim tBarInfo As Bar_Info = tBar.B_Bottom.A_IBar                            'truong hop khai norlazo 2 hang cot thep

        Dim X1 As Decimal = Xo - B_d / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + B_d / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Bottom rows are measured up from the bottom edge Yo - H_d by the combined cover.
        Dim dY As Decimal = Yo - H_d + SYS_Bar_Ao1 + SYS_Bar_Ao2
        ' A negative shift puts the leader below the row, by the cover plus 1.2 small text
        ' heights.
        Dim YTextShift As Decimal = (-SYS_Bar_Ao1 - SYS_Bar_Ao2 - 1.2 * SYS_D_TextH_SM)
        Dim X1Text As Decimal = Xo - B_d / 2 - 7 * SYS_D_TextH_SM
        ' With more than one bar, positions 1 and 2 of 2 put nodes at both ends, X1 and X2.
        ' Otherwise, including a quantity of 0, a single node is placed at the centre Xo.
        If tBarInfo.C_Quantity > 1 Then
            Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 1, 2)
            Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 2)
        Else
            Add_SNode_with_Line(Xo, dY, YTextShift)
        End If

        ' Interior nodes are added only for the listed ID and quantity pairs; any other pair keeps
        ' just the two end nodes. For example, ID 4 with quantity 4 adds positions 2 and 4 of 5 to
        ' the ends, giving four bars.
        Select Case tBarCapa_ID
            Case 1
                Select Case tBarInfo.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 3)
                End Select
            ' IDs 2 and 3 share one pattern: with four bars, the two interior positions of 4 are
            ' filled.
            Case 2, 3
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 4)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 4)
                End Select
            Case 4
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 5)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 5)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 5)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 5)
                End Select
            Case 5
                Select Case tBarInfo.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 5)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 5)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 5)
                End Select
            Case 6
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 6)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 6)
                    Case 6
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 6)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 6)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 6)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 6)
                End Select
            Case 7
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 7)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 7)
                    Case 7
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 7)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 7)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 7)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 7)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 7)
                End Select
            ' ID 8 divides the row into 9 positions. Quantity 4 fills positions 4 and 6, symmetric
            ' about the centre, and quantity 9 fills every interior position.
            Case 8
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 9)
                    Case 9
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 7, 9)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 8, 9)
                End Select
            ' ID 9 divides the row into 10 positions; quantity 4 uses positions 4 and 7, and
            ' quantity 10 fills every interior position.
            Case 9
                Select Case tBarInfo.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 7, 10)
                    Case 10
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 7, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 8, 10)
                        Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 9, 10)
                End Select
        End Select

        'draw line or quantity of bar
        If tBarInfo.C_Quantity > 1 Then
            ' With several bars the leader reaches toward the last bar at X2; Abs is needed
            ' because the shift here is negative.
            Add_Line(X1Text, dY + YTextShift, X2 - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
        Else
            ' A single bar's leader stops short of the centre node at Xo.
            Add_Line(X1Text, dY + YTextShift, Xo - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")

        End If
        ' Same quantity-and-diameter text as the other rows, placed relative to this row's leader.
        Add_Text_L_SMText(X1Text + 0.4 * SYS_D_TextH_SM, dY + YTextShift + 0.32 * SYS_D_TextH_SM, tBarInfo.C_Quantity & "%%c" & tBarInfo.B_Fi)

        'draw label
        For i As Integer = 0 To tBarInfo.A_Label.Count - 1
            ' Labels are spaced two text heights apart, leftward from X1Text.
            Dim X_SoThep As Decimal = X1Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            Add_SoThep(X_SoThep, dY + YTextShift, tBarInfo.A_Label(i))
        Next
    End Sub
    ''' <summary>
    ''' Draws the second bottom row when it has at least one bar. Its node pattern depends only on
    ''' the capacity ID, not on the quantity.
    ''' </summary>
    Public Sub Draw_Section_Bar_M_Bottom(ByVal Xo As Decimal, ByVal Yo As Decimal, _
                            ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim B_d As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H_d As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' The second bottom row is read from B_Bottom.B_MBar.
        Dim tBarInfo As Bar_Info = tBar.B_Bottom.B_MBar                            'truong hop khai norlazo 2 hang cot thep

        Dim X1 As Decimal = Xo - B_d / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + B_d / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim dY As Decimal = Yo - H_d + SYS_Bar_Ao1 + SYS_Bar_Ao2
        ' The extra 3.2 text heights, against 1.2 for the first bottom row, put this leader two
        ' text heights lower, so the two rows' texts do not overlap.
        Dim YTextShift As Decimal = (-SYS_Bar_Ao1 - SYS_Bar_Ao2 - 3.2 * SYS_D_TextH_SM)
        Dim X1Text As Decimal = Xo - B_d / 2 - 7 * SYS_D_TextH_SM
        ' Exits before the capacity lookup when there are no bars, so nothing is drawn for this
        ' row.
        If tBarInfo.C_Quantity < 1 Then Exit Sub
        Dim BarCapa_Info As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim dX As Decimal = 0
        'draw nodes
        If BarCapa_Info.A_Capacity > 1 Then dX = (X2 - X1) / (BarCapa_Info.A_Capacity - 1)

        ' In each case the leader's dX multiplier is one less than the highest node index, so the
        ' leader ends near the last node placed when the capacity equals that position count. IDs
        ' without a case, such as 3, get no nodes or leader but still get text and labels.
        Select Case tBarCapa_ID
            Case 1          'truong hop 2 thang
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 3)
                Add_Line(X1Text, dY + YTextShift, X1 + dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 2          'truong hop 3 thanh
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 4)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 4)
                Add_Line(X1Text, dY + YTextShift, X1 + 2 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 4
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 5)
                ' ID 4 places one centre node, position 3 of 5, and the leader runs toward that
                ' third slot.
                Add_Line(X1Text, dY + YTextShift, X1 + 2 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 5
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 5)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 5)
                Add_Line(X1Text, dY + YTextShift, X1 + 3 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 6
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 6)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 6)
                Add_Line(X1Text, dY + YTextShift, X1 + 4 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 7
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 7)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 4, 7)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 7)
                Add_Line(X1Text, dY + YTextShift, X1 + 5 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 8
                ' ID 8 skips positions 4 and 6 of 9, leaving gaps on both sides of the centre node
                ' at 5.
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 9)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 9)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 9)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 7, 9)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 8, 9)
                Add_Line(X1Text, dY + YTextShift, X1 + 7 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
            Case 9
                ' ID 9 fills positions 2, 3, 5, 6, 8 and 9 of 10, in pairs separated by empty
                ' slots 4 and 7.
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 2, 10)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 3, 10)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 5, 10)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 6, 10)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 8, 10)
                Add_SNode_by_ID_with_Line(X1, X2, dY, YTextShift, 9, 10)
                Add_Line(X1Text, dY + YTextShift, X1 + 8 * dX - 0.5 * Math.Abs(YTextShift), dY + YTextShift, "LA.KHAC")
        End Select
        ' The text sits above this row's lower leader, so it stays clear of the first bottom row's
        ' text.
        Add_Text_L_SMText(X1Text + 0.4 * SYS_D_TextH_SM, dY + YTextShift + 0.32 * SYS_D_TextH_SM, tBarInfo.C_Quantity & "%%c" & tBarInfo.B_Fi)
        For i As Integer = 0 To tBarInfo.A_Label.Count - 1
            Dim X_SoThep As Decimal = X1Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            ' Labels line up on this row's leader height, stepping two text heights leftward per
            ' label.
            Add_SoThep(X_SoThep, dY + YTextShift, tBarInfo.A_Label(i))
        Next
    End Sub

End Module
