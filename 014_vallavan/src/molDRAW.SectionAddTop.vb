' Draws the top reinforcement of a section view as AutoCAD geometry, with one routine per bar
' group read from tBar.A_Top: B_MBar, C_KBar and D_K3Bar. Each routine scales the section width by
' SYS_Draw_Scale_factor and insets the bar row from both side faces by SYS_Bar_Ao1 + SYS_Bar_Ao2.
' It then places bar nodes by passing a position number and a total, both picked from tBarCapa_ID.
' A horizontal leader runs from a label column left of the section toward the bars and carries the
' "count%%cdiameter" text and one Add_SoThep mark per A_Label entry. The K-bar routine also reads
' the D_K3Bar and B_MBar quantities to choose its leader height.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math

Partial Module molDraw
#Region "Draw Section"
    ''' <summary>
    ''' Draws the top main bars only when their quantity is positive. Which inner positions get
    ''' nodes depends only on tBarCapa_ID, not on C_Quantity, and position 1 and the last position
    ''' of each total are never passed here.
    ''' </summary>
    Public Sub Draw_Section_Bar_M_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim BB As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim HH As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        Dim tTopMBar As Bar_Info = tBar.A_Top.B_MBar

        ' Worked example: Xo = 0, a scaled width BB = 300 and SYS_Bar_Ao1 + SYS_Bar_Ao2 = 35 give
        ' X1 = -115 and X2 = 115, so the bar row spans 230 units centred on Xo.
        Dim X1 As Decimal = Xo - BB / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + BB / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Y1 sits the same inset below the top face Yo, and dy is positive, so the leader at Y1 +
        ' dy is drawn at Yo + 3.2 * SYS_D_TextH_SM, above the top face.
        Dim Y1 As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim dy As Decimal = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 3.2 * SYS_D_TextH_SM

        ' The label column sits seven small text heights left of the section's left face, and all
        ' three routines use this same X_Label.
        Dim X_Label As Decimal = Xo - BB / 2 - 7 * SYS_D_TextH_SM
        Dim BarCapa As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim dx As Decimal = 0
        ' dx splits X1..X2 evenly by BarCapa.A_Capacity minus one. The guard leaves dx at 0 for a
        ' capacity of 0 or 1, which avoids a division by zero, and the leader then ends just left
        ' of X1. With the numbers above and a capacity of 3, dx = 230 / 2 = 115.
        If BarCapa.A_Capacity > 1 Then dx = (X2 - X1) / (BarCapa.A_Capacity - 1)
        If tTopMBar.C_Quantity > 0 Then
            ' Each capacity ID maps to a total of positions: 1 to 3, 2 and 3 to 4, 4 and 5 to 5, 6
            ' to 6, 7 to 7, 8 to 9, and 9 to 10. An ID outside 1 to 9 draws no nodes and no
            ' leader, but the text and label marks below are still added.
            Select Case tBarCapa_ID
                Case 1
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 3) '' 3th: TOP   ''
                    ' In every case the leader's right end is X1 plus dx times (the total minus
                    ' two), pulled back by half of |dy|. Here the multiplier is 1, and it rises to
                    ' 8 for ID 9. For example, X1 = -115, dx = 115 and dy = 50 end the leader at
                    ' -25.
                    Add_Line(X_Label, Y1 + dy, X1 + dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 2, 3
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 4) '' 4th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 4) '' 4th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 2 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 4
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5) '' 5th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5) '' 5th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5) '' 5th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 3 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 5
                    ' ID 4 also uses a total of 5 but passes positions 2, 3 and 4, whereas ID 5
                    ' passes only 2 and 4 and skips the centre position 3.
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5) '' 5th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5) '' 5th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 3 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 6
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 6) '' 6th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 6) '' 6th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 4 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 7
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 7) '' 7th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 7) '' 7th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 7) '' 7th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 5 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 8
                    ' IDs 8 and 9 use totals of 9 and 10, one more than the ID. They skip some
                    ' inner positions: 4 and 6 of 9, and 4 and 7 of 10.
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 9) '' 9th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 9) '' 9th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 9) '' 9th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 9) '' 9th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 9) '' 9th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 7 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
                Case 9
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 10) '' 10th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 10) '' 10th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 10) '' 10th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 10) '' 10th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 10) '' 10th: TOP   ''
                    Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 9, 10) '' 10th: TOP   ''
                    Add_Line(X_Label, Y1 + dy, X1 + 8 * dx - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
            End Select
            ' The text starts 0.4 text heights right of the label column and 0.32 text heights
            ' (0.8 / 2.5) above the leader. %%c is AutoCAD's control code for the diameter symbol,
            ' so a quantity of 3 with B_Fi of 16 reads as 3, a diameter sign, then 16.
            Add_Text_L_SMText(X_Label + 0.4 * SYS_D_TextH_SM, Y1 + dy + 0.8 / 2.5 * SYS_D_TextH_SM, tTopMBar.C_Quantity & "%%c" & tTopMBar.B_Fi)
            For i As Integer = 0 To tTopMBar.A_Label.Count - 1
                ' Marks step leftward from one text height left of X_Label, two text heights
                ' apart. The first A_Label entry is nearest the text, and an empty list adds no
                ' marks.
                Add_SoThep(X_Label - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM, Y1 + dy, tTopMBar.A_Label(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the top K bars. Node positions depend on both tBarCapa_ID and C_Quantity, and the two
    ''' end positions are drawn whenever there is more than one bar.
    ''' </summary>
    Public Sub Draw_Section_Bar_K_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim BB As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim HH As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        Dim tTopKBar As Bar_Info = tBar.A_Top.C_KBar

        Dim X1 As Decimal = Xo - BB / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + BB / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' The K row sits 0.8 text heights below the main-bar row. The default negative dy puts the
        ' leader another 0.8 text heights lower, at Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 1.6 *
        ' SYS_D_TextH_SM.
        Dim Y1 As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 0.8 * SYS_D_TextH_SM
        Dim dy As Decimal = -0.8 * SYS_D_TextH_SM
        ' When K3 bars exist, dy turns positive and the K leader moves above the section. Writing
        ' A for Ao1 + Ao2 and T for the text height, Y1 + dy becomes Yo + 3.2T without main bars,
        ' the height of the main-bar leader. With main bars it becomes Yo + 5.2T, 2T above that
        ' leader.
        If tBar.A_Top.D_K3Bar.C_Quantity > 0 Then
            If tBar.A_Top.B_MBar.C_Quantity = 0 Then
                dy = 0.8 * SYS_D_TextH_SM + SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM + 2 * SYS_D_TextH_SM
            Else
                dy = 0.8 * SYS_D_TextH_SM + SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM + 4 * SYS_D_TextH_SM
            End If
        End If

        Dim X_Label As Decimal = Xo - BB / 2 - 7 * SYS_D_TextH_SM
        If tTopKBar.C_Quantity > 0 Then
            ' With two or more bars, positions 1 and 2 of a total of 2 are passed first. A single
            ' bar instead gets one node at the section centre Xo.
            If tTopKBar.C_Quantity > 1 Then
                Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 1, 2)
                Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 2)
            Else
                Add_SNode_with_Line(Xo, Y1, dy)
            End If
            ' Inner positions are added only when C_Quantity matches a count listed for the
            ' capacity ID. For example, ID 4 (total 5) with 4 bars adds positions 2 and 4, which
            ' makes four bars with the two ends. A count with no listed case, such as 3 under ID
            ' 4, leaves only the two end nodes.
            Select Case tBarCapa_ID
                Case 1 '-----3th----''
                    Select Case tTopKBar.C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 3)
                    End Select
                Case 2, 3 '-----4th----''
                    Select Case tTopKBar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 4)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 4)
                    End Select

                Case 4 '-----5th----''
                    Select Case tTopKBar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                    End Select
                Case 5 '-----5th----''
                    Select Case tTopKBar.C_Quantity
                        ' Three bars under ID 5 add only the centre position 3 of 5 between the
                        ' two ends.
                        Case 3
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                    End Select
                Case 6 '-----6th----''
                    Select Case tTopKBar.C_Quantity
                        ' For four bars, IDs 6, 7, 8 and 9 use inner positions 3 and 4 of 6, 3 and
                        ' 5 of 7, 4 and 6 of 9, and 4 and 7 of 10.
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 6)
                    End Select
                Case 7 '-----7th----''
                    Select Case tTopKBar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 7)
                    End Select
                Case 8 '-----9th----''
                    Select Case tTopKBar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 9)
                    End Select

                Case 9 '-----10th----''
                    Select Case tTopKBar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 10)
                        Case 10
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 9, 10)
                    End Select
            End Select

            ' Abs keeps the half-|dy| pull-back pointing left whether dy is the negative default
            ' or the positive K3 offset. With several bars the leader runs to X2; a single bar
            ' only runs it to the centre Xo.
            If tTopKBar.C_Quantity > 1 Then
                Add_Line(X_Label, Y1 + dy, X2 - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
            Else
                Add_Line(X_Label, Y1 + dy, Xo - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
            End If
            ' The text and marks use the main-bar offsets, measured from whichever leader height
            ' dy selected.
            Add_Text_L_SMText(X_Label + 0.4 * SYS_D_TextH_SM, Y1 + dy + 0.8 / 2.5 * SYS_D_TextH_SM, tTopKBar.C_Quantity & "%%c" & tTopKBar.B_Fi)
            For i As Integer = 0 To tTopKBar.A_Label.Count - 1
                Add_SoThep(X_Label - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM, Y1 + dy, tTopKBar.A_Label(i))
            Next

        End If
    End Sub
    ''' <summary>
    ''' Draws the top K3 bars with the same node and leader rules as the K-bar routine, but at a
    ''' fixed row and leader height.
    ''' </summary>
    Public Sub Draw_Section_Bar_K3_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim BB As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim HH As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        Dim tTopK3Bar As Bar_Info = tBar.A_Top.D_K3Bar

        Dim X1 As Decimal = Xo - BB / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + BB / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Y1 = Yo - A - 1.6T and dy = 0.8T place this leader at Yo - A - 0.8T. That is the K row's
        ' Y1, above the default K leader at Yo - A - 1.6T. The K routine lifts its own leader
        ' under the same quantity test used here.
        Dim Y1 As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2 - 1.6 * SYS_D_TextH_SM
        Dim dy As Decimal = 0.8 * SYS_D_TextH_SM

        Dim X_Label As Decimal = Xo - BB / 2 - 7 * SYS_D_TextH_SM
        ' Nothing is drawn for a quantity of 0 or less, which is the same condition the K routine
        ' tests before moving its leader.
        If tTopK3Bar.C_Quantity > 0 Then
            If tTopK3Bar.C_Quantity > 1 Then
                Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 1, 2)
                Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 2)
            Else
                Add_SNode_with_Line(Xo, Y1, dy)
            End If
            ' This case table repeats the K-bar routine's table entry for entry, with no shared
            ' code between them.
            Select Case tBarCapa_ID
                Case 1 '-----3th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 3)
                    End Select
                Case 2, 3 '-----4th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 4)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 4)
                    End Select

                Case 4 '-----5th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                    End Select
                Case 5 '-----5th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 5)
                    End Select
                Case 6 '-----6th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 6)
                    End Select
                Case 7 '-----7th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 7)
                    End Select
                Case 8 '-----9th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 9)
                    End Select

                Case 9 '-----10th----''
                    Select Case tTopK3Bar.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 10)
                        Case 10
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 2, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 3, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 5, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 6, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 7, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 8, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, dy, 9, 10)
                    End Select
            End Select

            ' dy is always positive here, so Abs has no effect, and the leader ends 0.4 text
            ' heights short of X2 or of Xo.
            If tTopK3Bar.C_Quantity > 1 Then
                Add_Line(X_Label, Y1 + dy, X2 - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
            Else
                Add_Line(X_Label, Y1 + dy, Xo - 0.5 * Abs(dy), Y1 + dy, "LA.KHAC")
            End If
            ' The text and marks keep the same offsets as the other two routines, so all three
            ' labels line up in the column at X_Label.
            Add_Text_L_SMText(X_Label + 0.4 * SYS_D_TextH_SM, Y1 + dy + 0.8 / 2.5 * SYS_D_TextH_SM, tTopK3Bar.C_Quantity & "%%c" & tTopK3Bar.B_Fi)
            For i As Integer = 0 To tTopK3Bar.A_Label.Count - 1
                Add_SoThep(X_Label - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM, Y1 + dy, tTopK3Bar.A_Label(i))
            Next
        End If
    End Sub

#End Region
End Module
