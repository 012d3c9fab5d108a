' Draws the reinforcement-bar markers for two bottom bar rows of a beam cross section: one public
' routine draws the C_KBar row and the other the D_K3Bar row, both through the module's shared
' drawing helpers. Each routine scales the section width and height by SYS_Draw_Scale_factor and
' takes the inner bar limits from the cover offsets SYS_Bar_Ao1 and SYS_Bar_Ao2. It then places
' marker nodes for the row and draws a leader line carrying the quantity-and-diameter text and the
' bar labels left of the section. The C_KBar routine also reads the D_K3Bar and B_MBar quantities,
' so its leader drops below the section whenever a K3 row is present.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry


Partial Module molDraw
#Region "Draw_Section_Bar"
    ''' <summary>
    ''' Draws the C_KBar row of the bottom bars. Xo is the section's horizontal centre and Yo its
    ''' top edge, because the row height is measured from Yo - tH. tBarCapa_ID chooses how bars
    ''' between the two end positions are spread.
    ''' </summary>
    Public Sub Draw_Section_Bar_K_Bottom(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tBar As molSYS_TYPE.Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim tB As Decimal = (tSection.A_B * SYS_Draw_Scale_factor)
        Dim tH As Decimal = (tSection.B_H * SYS_Draw_Scale_factor)
        Dim tInfoBar As Bar_Info = tBar.B_Bottom.C_KBar
        ' tXo1 and tXo2 are the left and right inner limits of the bars: half the scaled width
        ' from the centre, less both cover offsets. For tB = 300 and covers 25 + 10 they come out
        ' as Xo - 115 and Xo + 115.
        Dim tXo1 As Decimal = Xo - tB / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim tXo2 As Decimal = Xo + tB / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' The row sits the covers plus 0.8 text heights above the bottom edge Yo - tH. The K3
        ' routine uses 1.6 here, so its row is drawn 0.8 text heights higher than this one.
        Dim tYo As Decimal = Yo - tH + SYS_Bar_Ao1 + SYS_Bar_Ao2 + 0.8 * SYS_D_TextH_SM
        ' dy is the vertical offset from the marker row to its leader line. By default it is
        ' positive, so the leader sits just above the row.
        Dim dy As Decimal = 0.8 * SYS_D_TextH_SM
        ' When a K3 row exists, its leader takes the space above, so this leader is moved below
        ' the section instead. dy turns negative to clear the row offset, the covers and extra
        ' text rows.
        If (tBar.B_Bottom.D_K3Bar.C_Quantity > 0) Then
            If (tBar.B_Bottom.B_MBar.C_Quantity = 0) Then
                ' With text height 1 and covers summing to 3, dy = -0.8 - 3 - 1.2 - 2 = -7, so the
                ' leader lands 7 below the row.
                dy = -0.8 * SYS_D_TextH_SM - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 1.2 * SYS_D_TextH_SM - 2 * SYS_D_TextH_SM
            Else
                ' When B_MBar bars are present, one more text row of 2 heights is reserved, giving
                ' -9 for the same numbers.
                dy = -0.8 * SYS_D_TextH_SM - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 1.2 * SYS_D_TextH_SM - 2 * 2 * SYS_D_TextH_SM
            End If
        End If
        ' The leader and its text start seven text heights left of the section's left edge.
        Dim tXText As Decimal = Xo - tB / 2 - 7 * SYS_D_TextH_SM
        With tInfoBar
            ' A quantity of zero or less draws nothing: no markers, leader, text or labels.
            If Not (.C_Quantity >= 1) Then
                Return
            End If
            ' For more than one bar, the end positions (index 1 and 2 with count 2) are always
            ' placed before any intermediate ones.
            If (.C_Quantity > 1) Then
                Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 1, 2)
                Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 2)
            Else
                ' A single bar is drawn at the section centre Xo, and tBarCapa_ID adds nothing for
                ' it.
                Add_SNode_with_Line(Xo, tYo, dy)
            End If
            ' tBarCapa_ID selects the slot count across the row: 3 for ID 1, 4 for IDs 2 and 3, 5
            ' for 4 and 5, then 6, 7, 9 for ID 8 and 10 for ID 9. Only the quantities listed get
            ' intermediate markers. Any other quantity, or an ID outside 1 to 9, keeps just the
            ' two ends.
            Select Case tBarCapa_ID
                Case 1
                    ' Three bars on capacity 1 add the middle slot, 2 of 3.
                    If (.C_Quantity <> 3) Then Exit Select
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 3)
                Case 2, 3
                    If (.C_Quantity <> 4) Then Exit Select
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 4)
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 4)
                Case 4
                    ' Four bars use slots 2 and 4 of 5 and leave the centre slot 3 empty. Five
                    ' bars fill slots 2 to 4.
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                    End Select
                Case 5
                    Select Case .C_Quantity
                        ' Three bars on capacity 5 add only the centre slot, 3 of 5.
                        Case 3
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                    End Select
                Case 6
                    Select Case .C_Quantity
                        ' Four bars on capacity 6 use the two middle slots, 3 and 4 of 6. The K3
                        ' routine uses 2 and 5 here instead.
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 6)
                    End Select
                Case 7
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 7)
                    End Select
                Case 8
                    Select Case .C_Quantity
                        ' For capacity 8 the slot count is 9. Four bars take slots 4 and 6 around
                        ' the empty centre slot 5.
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 8, 9)
                    End Select
                Case 9
                    Select Case .C_Quantity
                        Case 4
                            ' For capacity 9 the count is 10, and four bars take slots 4 and 7.
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 10)
                        Case 10
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 8, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 9, 10)
                    End Select
            End Select
            '| Draw text
            If (.C_Quantity > 1) Then
                ' dy can be negative here, so Math.Abs keeps the gap between the leader end and
                ' the last marker positive. The leader stops just short of tXo2 for several bars,
                ' or of Xo for one.
                Add_Line(tXText, tYo + dy, tXo2 - 0.5 * Math.Abs(dy), tYo + dy, "LA.KHAC")
            Else
                Add_Line(tXText, tYo + dy, Xo - 0.5 * Math.Abs(dy), tYo + dy, "LA.KHAC")
            End If
            ' The text reads the quantity, the AutoCAD %%c diameter-symbol code, then B_Fi. It is
            ' placed 0.4 text heights right of the leader start and 0.32 heights above the line.
            Add_Text_L_SMText(tXText + 0.4 * SYS_D_TextH_SM, tYo + dy + 0.32 * SYS_D_TextH_SM, .C_Quantity & "%%c" & .B_Fi)
            ' Labels are stacked leftwards from the leader start, 2 text heights apart: i = 0 at
            ' tXText - 1 height, i = 1 at tXText - 3 heights. An empty A_Label draws no labels.
            For i As Integer = 0 To .A_Label.Count - 1
                Dim tXoText As Decimal = tXText - SYS_D_TextH_SM - 2 * i * SYS_D_TextH_SM
                Add_SoThep(tXoText, tYo + dy, .A_Label(i))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Draws the D_K3Bar row with the same slot layouts as the K routine, except for four bars on
    ''' capacity 6. Its leader always stays above its own row.
    ''' </summary>
    Public Sub Draw_Section_Bar_K3_Bottom(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tBar As molSYS_TYPE.Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim tB As Decimal = (tSection.A_B * SYS_Draw_Scale_factor)
        Dim tH As Decimal = (tSection.B_H * SYS_Draw_Scale_factor)
        Dim tInfoBar As Bar_Info = tBar.B_Bottom.D_K3Bar
        Dim tXo1 As Decimal = Xo - tB / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim tXo2 As Decimal = Xo + tB / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' This row sits 0.8 text heights above the K row, so both rows can be drawn in the same
        ' section without overlapping markers.
        Dim tYo As Decimal = Yo - tH + SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.6 * SYS_D_TextH_SM
        ' dy is fixed and positive, so the leader lies 2.4 text heights plus the covers above the
        ' bottom edge.
        Dim dy As Decimal = 0.8 * SYS_D_TextH_SM
        Dim tXText As Decimal = Xo - tB / 2 - 7 * SYS_D_TextH_SM
        With tInfoBar
            ' As in the K routine, a quantity below 1 leaves the drawing untouched.
            If Not (.C_Quantity >= 1) Then
                Return
            End If
            If (.C_Quantity > 1) Then
                Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 1, 2)
                Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 2)
            Else
                Add_SNode_with_Line(Xo, tYo, dy)
            End If
            ' The slot counts per capacity ID and the quantity cases match the K routine, so a
            ' change to one layout usually needs the same change there.
            Select Case tBarCapa_ID
                Case 1
                    If (.C_Quantity <> 3) Then Exit Select
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 3)
                Case 2, 3
                    If (.C_Quantity <> 4) Then Exit Select
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 4)
                    Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 4)
                Case 4
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                    End Select
                Case 5
                    Select Case .C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 5)
                    End Select
                Case 6
                    Select Case .C_Quantity
                        ' Four bars on capacity 6 use slots 2 and 5 of 6, unlike the K row's 3 and
                        ' 4.
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 6)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 6)
                    End Select
                Case 7
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 7)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 7)
                    End Select
                Case 8
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 9)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 8, 9)
                    End Select
                Case 9
                    Select Case .C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 10)
                        Case 10
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 2, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 3, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 5, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 6, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 7, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 8, 10)
                            Add_SNode_by_ID_with_Line(tXo1, tXo2, tYo, dy, 9, 10)
                    End Select
            End Select
            '| Draw text
            If (.C_Quantity > 1) Then
                ' dy is always positive in this routine, so it is used directly without Math.Abs.
                Add_Line(tXText, tYo + dy, tXo2 - 0.5 * dy, tYo + dy, "LA.KHAC")
            Else
                Add_Line(tXText, tYo + dy, Xo - 0.5 * dy, tYo + dy, "LA.KHAC")
            End If
            ' The text uses the same quantity, diameter-symbol and B_Fi format and placement as
            ' the K row, relative to this row's leader.
            Add_Text_L_SMText(tXText + 0.4 * SYS_D_TextH_SM, tYo + dy + 0.32 * SYS_D_TextH_SM, .C_Quantity & "%%c" & .B_Fi)
            For i As Integer = 0 To .A_Label.Count - 1
                ' Each label sits 2 text heights further left than the one before, on the leader
                ' line.
                Dim tXoText As Decimal = tXText - SYS_D_TextH_SM - 2 * i * SYS_D_TextH_SM
                Add_SoThep(tXoText, tYo + dy, .A_Label(i))
            Next
        End With
    End Sub

#End Region
End Module
