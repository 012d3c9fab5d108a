' Draws the top reinforcement bars of a beam cross-section in the active drawing, together with a
' leader line, a count-and-diameter note and bar label markers. Each routine scales the section
' width by SYS_Draw_Scale_factor and insets the bar row from both side faces by a fixed 15-unit
' offset plus the cover SYS_Bar_Ao, both rescaled by SYS_Draw_Scale / 25. Bar nodes are placed
' through Add_SNode_by_ID_with_Line, which gets the left and right bar bounds and an
' index-and-count pair, so the layout comes from the capacity ID and bar quantity in the Select
' Case tables. Both routines then run Add_Line, Add_Text_L_SMText and Add_SoThep in the same way,
' so the annotation text sits at the same offset from the leader line.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports System.Text.Json
Imports System.Math
Imports System.Drawing

Partial Module molDraw

#Region "Draw Section Bar K3"
    ''' <summary>
    ''' Draws the K3 bar row (tBar.A_Top.D_K3Bar) below the top face of the section centred at Xo,
    ''' with Yo as the top edge. tBarCapa_ID selects which interior positions are filled for a given
    ''' quantity. Nothing is drawn when the quantity is zero or less.
    ''' </summary>
    Sub Draw_Section_Bar_K3_Top(Xo As Decimal, Yo As Decimal, _
                                tSection As Section_Info, tBar As Section_Bar_Info, tBarCapa_ID As Integer)

        ' Fixed 15-unit offset, drawn at true size when SYS_Draw_Scale is 25. For example, a scale
        ' of 50 gives 15 * 50 / 25 = 30 drawing units.
        Dim Dis_A_SText As Decimal = 15 * SYS_Draw_Scale / 25
        ' Cover distance, scaled the same way as Dis_A_SText, so the two always add together as
        ' one inset from each face.
        Dim Dis_Chan_Thep As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25

        ' Section width in drawing units. For example, A_B = 300 with a factor of 1 gives 300, so
        ' each face lies 150 units from Xo.
        Dim W_Dam As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H_Dam As Decimal = tSection.B_H * SYS_Draw_Scale_factor

        ' The K3 bar data is read from the top-bar group. Its C_Quantity, B_Fi and A_Label drive
        ' every later step.
        Dim tBarInfo As Bar_Info = tBar.A_Top.D_K3Bar

        ' The outer bar centres sit inside each face by the offset plus the cover. With W_Dam =
        ' 300, Dis_A_SText = 30 and a cover of 25, the left bar is at Xo - 150 + 55 = Xo - 95, and
        ' the right bar mirrors it at Xo + 95.
        Dim X_LeftBar As Decimal = Xo - W_Dam / 2 + Dis_A_SText + Dis_Chan_Thep
        Dim X_RightBar As Decimal = Xo + W_Dam / 2 - Dis_A_SText - Dis_Chan_Thep
        ' The row is pushed down by a further 2 * MD_N below the cover line. This keeps it lower
        ' than the T-bar row, which sits at the cover line only.
        Dim Y_Bar As Decimal = Yo - Dis_A_SText - Dis_Chan_Thep - 2 * MD_N
        ' MD_N is passed to the node helper as R_Bar. The same value also lifts the leader line
        ' above the row, at Y_Bar + R_Bar.
        Dim R_Bar As Decimal = MD_N

        ' Anchor of the annotation, 7 small-text heights to the left of the section's left face.
        ' The leader line starts here, and labels stack further left of it.
        Dim X_Text As Decimal = Xo - W_Dam / 2 - 7 * SYS_D_TextH_SM

        ' A zero or negative quantity skips all drawing, including the note and the labels.
        If tBarInfo.C_Quantity > 0 Then
            ' Two or more bars always get the two outer positions, index 1 and 2 of count 2.
            ' Interior positions come from the table below.
            If tBarInfo.C_Quantity > 1 Then
                Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 1, 2)
                Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 2)
            Else
                ' A single bar is placed at the section centre Xo instead of at an indexed
                ' position.
                Add_SNode_with_Line(Xo, Y_Bar, R_Bar)
            End If

            ' Adds interior bars on top of the outer pair. Each capacity ID lists only certain
            ' quantities. Any other quantity falls through, so only the nodes placed above are
            ' drawn.
            Select Case tBarCapa_ID
                ' Capacity 1 with 3 bars adds index 2 of 3 between the outer pair.
                Case 1
                    Select Case tBarInfo.C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 3)
                    End Select
                ' Capacities 2 and 3 share one layout: 4 bars add indexes 2 and 3 of count 4.
                Case 2, 3
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 4)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 4)
                    End Select
                ' From capacity 4 on, the count passed to the helper sets the grid. Four bars use
                ' two chosen interior slots, and a full row fills every slot from 2 to count - 1.
                ' Here 4 bars use slots 2 and 4 of 5, and 5 bars use slots 2, 3 and 4.
                Case 4
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 5)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 5)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 5)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 5)
                    End Select
                ' Capacity 5 with 3 bars adds only slot 3 of 5. With 5 bars it fills slots 2 to 4
                ' of the same five-slot grid.
                Case 5
                    Select Case tBarInfo.C_Quantity
                        Case 3
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 5)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 5)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 5)
                    End Select
                Case 6
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 6)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 6)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 6)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 6)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 6)
                    End Select
                ' Capacity 7 with 4 bars uses slots 3 and 5 of 7, which are equally spaced from
                ' the ends. With 7 bars it fills slots 2 to 6.
                Case 7
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 7)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 7)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 7)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 7)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 7)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 7)
                    End Select
                ' Capacity ID 8 uses a nine-slot grid. With 4 bars it uses slots 4 and 6 of 9, and
                ' with 9 bars it fills slots 2 to 8.
                Case 8
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 9)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 9)
                    End Select
                ' Capacity ID 9 uses a ten-slot grid. With 4 bars it uses slots 4 and 7 of 10, and
                ' with 10 bars it fills slots 2 to 9.
                Case 9
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 10)
                        Case 10
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 10)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 10)
                    End Select
                ' Capacity ID 10 uses an eight-slot grid. With 4 bars it uses slots 3 and 6 of 8,
                ' and with 8 bars it fills slots 2 to 7.
                Case 10
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 8)
                        Case 8
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 8)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 8)
                    End Select
                ' Capacity ID 11 with 4 bars uses slots 4 and 8 of 11. With 11 bars it fills slots
                ' 2 to 10.
                Case 11
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 11)
                        Case 11
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 11)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 11)
                    End Select
                Case 12
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 12)
                        Case 12
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 12)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 12)
                    End Select
                Case 13
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 13)
                        Case 13
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 13)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 13)
                    End Select
                ' Capacity ID 14 with 4 bars uses slots 5 and 10 of 14. With 14 bars it fills
                ' slots 2 to 13.
                Case 14
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 14)
                        Case 14
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 14)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 14)
                    End Select
                ' Capacity ID 15 with 4 bars uses slots 6 and 10 of 15. With 15 bars it fills
                ' slots 2 to 14.
                Case 15
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 15)
                        Case 15
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 15)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 15)
                    End Select
                Case 16
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 16)
                        Case 16
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 16)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 15, 16)
                    End Select
                ' Capacity ID 17 with 4 bars uses slots 6 and 12 of 17. With 17 bars it fills
                ' slots 2 to 16.
                Case 17
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 17)
                        Case 17
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 15, 17)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 16, 17)
                    End Select
                ' Capacity ID 18 with 4 bars uses slots 7 and 12 of 18. With 18 bars it fills
                ' slots 2 to 17.
                Case 18
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 18)
                        Case 18
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 15, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 16, 18)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 17, 18)
                    End Select
                Case 19
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 19)
                        Case 19
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 15, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 16, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 17, 19)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 18, 19)
                    End Select
                ' Capacity ID 20 with 4 bars uses slots 7 and 14 of 20. With 20 bars it fills
                ' slots 2 to 19.
                Case 20
                    Select Case tBarInfo.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 20)
                        Case 20
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 5, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 6, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 7, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 8, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 9, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 10, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 11, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 12, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 13, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 14, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 15, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 16, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 17, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 18, 20)
                            Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 19, 20)

                    End Select
            End Select

            ' The leader line runs from the annotation anchor to half of R_Bar short of the right
            ' bar. This lets it reach across the whole row at height Y_Bar + R_Bar. Abs keeps the
            ' shortening in the same direction if MD_N is negative.
            If tBarInfo.C_Quantity > 1 Then
                Add_Line(X_Text, Y_Bar + R_Bar, X_RightBar - 0.5 * Abs(R_Bar), Y_Bar + R_Bar, LA_KHAC)
            Else
                ' With a single bar, the leader stops half of R_Bar short of the centre bar at Xo.
                Add_Line(X_Text, Y_Bar + R_Bar, Xo - 0.5 * Abs(R_Bar), Y_Bar + R_Bar, LA_KHAC)
            End If

            ' The note is placed just above the leader line's left end, at 0.4 and 0.32 small-text
            ' heights. In the string, %%c is the AutoCAD control code for the diameter symbol. For
            ' example, quantity 3 and B_Fi 20 give the diameter note for 3 bars of 20.
            Add_Text_L_SMText(X_Text + 0.4 * SYS_D_TextH_SM, Y_Bar + R_Bar + 0.32 * SYS_D_TextH_SM, _
            tBarInfo.C_Quantity & "%%c" & tBarInfo.B_Fi)

            ' Each label marker is centred on the leader height and stacked leftwards, 2 text
            ' heights apart. The first marker sits 1 text height left of X_Text. An empty A_Label
            ' draws no markers.
            For i As Integer = 0 To tBarInfo.A_Label.Count - 1
                Add_SoThep(X_Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM, Y_Bar + R_Bar, tBarInfo.A_Label.Item(i))
            Next

        End If
    End Sub

#End Region

#Region " Draw Section_Bar_T_Top"

    ''' <summary>
    ''' Draws the T bars (tBar.A_Top.E_TBar) for the section centred at Xo with its top edge at Yo.
    ''' Nodes and a leader line are drawn only for capacity IDs 3 and 4. The note and labels are
    ''' drawn for any positive quantity.
    ''' </summary>
    Sub Draw_Section_Bar_T_Top(Xo As Decimal, Yo As Decimal, _
                              tSection As Section_Info, tBar As Section_Bar_Info, tBarCapa_ID As Integer)

        Dim Dis_A_SText As Decimal = 15 * SYS_Draw_Scale / 25
        Dim Dis_Chan_Thep As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25

        Dim W_Dam As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H_Dam As Decimal = tSection.B_H * SYS_Draw_Scale_factor

        ' T-bar data comes from the same top group as the K3 bars but from its E_TBar member.
        Dim tBarInfo As Bar_Info = tBar.A_Top.E_TBar

        Dim X_LeftBar As Decimal = Xo - W_Dam / 2 + Dis_A_SText + Dis_Chan_Thep
        Dim X_RightBar As Decimal = Xo + W_Dam / 2 - Dis_A_SText - Dis_Chan_Thep
        ' Unlike the K3 row, there is no extra 2 * MD_N drop here, so the bars sit directly at the
        ' cover line.
        Dim Y_Bar As Decimal = Yo - Dis_A_SText - Dis_Chan_Thep
        ' R_Bar is much larger here. Y_Bar + R_Bar = Yo + 3.2 small-text heights, so the leader
        ' line and note sit above the section's top edge rather than inside it.
        Dim R_Bar As Decimal = Dis_A_SText + Dis_Chan_Thep + 3.2 * SYS_D_TextH_SM

        ' Same anchor as the K3 routine, 7 small-text heights left of the left face. This keeps
        ' both annotations aligned in one column.
        Dim X_Text As Decimal = Xo - W_Dam / 2 - 7 * SYS_D_TextH_SM

        ' The capacity record for this ID supplies A_Capacity, the number of equal slots across
        ' the bar span.
        Dim tBarCapacity As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim Dis_DS As Decimal = 0
        ' Slot spacing is the span divided by the gaps between slots. The guard avoids dividing by
        ' zero when capacity is 1 or less, leaving Dis_DS at 0. For example, a span of 200 with
        ' capacity 5 gives 200 / 4 = 50.
        If tBarCapacity.A_Capacity > 1 Then
            Dis_DS = (X_RightBar - X_LeftBar) / (tBarCapacity.A_Capacity - 1)
        End If

        ' Quantity zero or less skips the nodes, the line, the note and the labels.
        If tBarInfo.C_Quantity > 0 Then
            Select Case tBarCapa_ID
                ' Capacity ID 3 places slots 2 and 3 of a four-slot grid. The leader ends half of
                ' R_Bar before slot 3, at X_LeftBar + 2 * Dis_DS.
                Case 3
                    Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 4)
                    Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 3, 4)
                    Add_Line(X_Text, Y_Bar + R_Bar, X_LeftBar + 2 * Dis_DS - 0.5 * R_Bar, Y_Bar + R_Bar, LA_KHAC)
                ' Capacity ID 4 places slots 2 and 4 of a five-slot grid. The leader ends half of
                ' R_Bar before slot 4, at X_LeftBar + 3 * Dis_DS. With the example spacing of 50,
                ' that is X_LeftBar + 150 - 0.5 * R_Bar.
                Case 4
                    Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 2, 5)
                    Add_SNode_by_ID_with_Line(X_LeftBar, X_RightBar, Y_Bar, R_Bar, 4, 5)
                    Add_Line(X_Text, Y_Bar + R_Bar, X_LeftBar + 3 * Dis_DS - 0.5 * R_Bar, Y_Bar + R_Bar, LA_KHAC)
            End Select

            ' The note uses the same offsets as in the K3 routine. It is still written for
            ' capacity IDs with no nodes or leader line.
            Add_Text_L_SMText(X_Text + 0.4 * SYS_D_TextH_SM, Y_Bar + R_Bar + 0.32 * SYS_D_TextH_SM, _
                              tBarInfo.C_Quantity & "%%c" & tBarInfo.B_Fi)

            ' Label markers stack leftwards from the anchor at 2 text heights per label, at the
            ' raised leader height.
            For i As Integer = 0 To tBarInfo.A_Label.Count - 1
                Add_SoThep(X_Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM, Y_Bar + R_Bar, tBarInfo.A_Label.Item(i))
            Next
        End If

    End Sub

#End Region

End Module
