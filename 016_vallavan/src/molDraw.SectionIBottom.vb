' Draws the callout for the bottom bar row of a section: node marks with lines at the bar
' positions, a horizontal leader to the left, count-and-diameter text on the leader, and label
' marks further left. A single routine does all of this, reading the section size, the bar record
' at tBar.B_Bottom.A_IBar, and module-wide settings such as SYS_Draw_Scale, SYS_Draw_Scale_factor,
' SYS_Bar_Ao and SYS_D_TextH_SM. It computes the geometry once and passes the same values to every
' drawing helper, so the node marks, the leader and the texts share one baseline and one set of
' offsets. A lookup on tBarCapa_ID and the bar quantity decides which interior nodes are drawn, on
' top of the end nodes that any quantity above one gets.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System
Imports Microsoft.VisualBasic.FileIO


Partial Module molDraw


#Region "BAN VE MAT CAT DAM"



#Region "QUET THEP CANH DAM"

    ''' <summary>
    ''' Xo is the horizontal centre of the section, and Yo is the level from which the scaled height
    ''' bB is subtracted to reach the bar row. tBarCapa_ID is read only by the Select Case below and
    ''' is never checked against C_Quantity, so a pair with no matching case draws only the end or
    ''' centre node.
    ''' </summary>
    Public Sub Draw_Section_Bar_I_Bottom(ByVal Xo@, ByVal Yo@, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tBar As molSYS_TYPE.Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim bB@, bD@
        Dim bSS@, bDD@
        Dim bEE@, bYY@, bHH@
        Dim tIBar As molSYS_TYPE.Bar_Info
        ' This offset grows linearly with the drawing scale: SYS_Draw_Scale 25 gives 15, and 50
        ' gives 30. bDD below uses the same /25 scaling, so both offsets grow in step with the
        ' scale.
        Dim D_SM_H@ = (15 * SYS_Draw_Scale / 25)
        'thong tin thi cong

        bDD = SYS_Bar_Ao * SYS_Draw_Scale / 25
        ' The section sizes use SYS_Draw_Scale_factor, while the offsets above use SYS_Draw_Scale
        ' / 25. A change to one factor therefore does not rescale the other group.
        bD = tSection.A_B * SYS_Draw_Scale_factor
        bB = tSection.B_H * SYS_Draw_Scale_factor
        'DONG 1   
        tIBar = tBar.B_Bottom.A_IBar
        'theo chieu ngang
        bSS = Xo - bD / 2 + D_SM_H + bDD
        ' bSS and bEE mirror each other about Xo, each inset from its own side by D_SM_H + bDD.
        ' For example, Xo 0, bD 300, D_SM_H 15 and bDD 25 give bSS -110 and bEE 110. If bD is less
        ' than twice that inset, bSS ends up to the right of bEE.
        bEE = Xo + bD / 2 - D_SM_H - bDD

        ' The row sits D_SM_H + bDD above the level Yo - bB, the same inset used at the sides, so
        ' the nodes keep one distance from both the side and the lower edge.
        bYY = Yo - bB + D_SM_H + bDD
        ' bHH is negative, so bYY + bHH lies below the bar row, and the extra 1.2 text heights
        ' leave room for the text written above the leader. For example, D_SM_H 15, bDD 25 and
        ' text height 2.5 give bHH -43, placing the leader 43 units under bYY.
        bHH = -D_SM_H - bDD - 1.2 * SYS_D_TextH_SM

        ' The leader starts 7 text heights to the left of the section side Xo - bD/2, and the
        ' label marks are stacked further left of this point.
        Dim oT@ = Xo - bD / 2 - 7 * SYS_D_TextH_SM

        ' With more than one bar, the two end nodes (pairs 1,2 and 2,2) are drawn here for every
        ' layout, so the cases below add only interior nodes. With one bar, or zero, a single node
        ' goes at Xo instead.
        If tIBar.C_Quantity > 1 Then
            'two endge
            Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 1, 2)
            Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 2)
        Else
            ' Only the centre x is passed here, not bSS and bEE, so a single bar does not depend
            ' on the side insets.
            Call Add_SNode_with_Line(Xo, bYY, bHH)
        End If
        'ZO PHAN TIEP THEO
        Select Case tBarCapa_ID
            ' ID 1 adds an interior node only for three bars, the pair (2,3). Any other quantity
            ' under ID 1 keeps just the end nodes.
            Case 1
                Select Case tIBar.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 3)
                End Select
            ' IDs 2 and 3 share one layout and respond only to four bars, adding indices 2 and 3
            ' with second argument 4.
            Case 2, 3
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 4)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 4)
                End Select
            ' ID 4 uses second argument 5 for both quantities: four bars get indices 2 and 4,
            ' while five bars also get index 3.
            Case 4
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 5)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 5)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 5)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 5)
                End Select
            ' ID 5 with three bars draws only index 3 of 5, while five bars draw indices 2, 3 and
            ' 4.
            Case 5
                Select Case tIBar.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 5)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 5)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 5)
                End Select
            ' From ID 6 upward, each case has a reduced layout for four bars that adds exactly two
            ' interior indices, and a full layout that adds every index from 2 up to one below the
            ' second argument, where the quantity equals that argument. For example, ID 6 with
            ' four bars draws (3,6) and (4,6), and with six bars it draws (2,6) through (5,6).
            Case 6
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 6)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 6)
                    Case 6
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 6)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 6)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 6)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 6)
                End Select
            Case 7
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 7)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 7)
                    Case 7
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 7)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 7)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 7)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 7)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 7)
                End Select
            ' For ID 8, the second argument is 9 and the full layout answers to nine bars, not
            ' eight. ID 9 likewise uses 10 and ten bars.
            Case 8
                Select Case tIBar.C_Quantity
                    Case 4
                        ' The two interior indices for four bars here are 4 and 6 out of 9.
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 9)
                    Case 9
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 9)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 9)
                End Select
            ' For four bars, ID 9 picks indices 4 and 7 out of 10.
            Case 9
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 10)
                    Case 10
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 10)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 10)
                End Select
            ' ID 10 uses second argument 8 in both branches, and its full layout answers to eight
            ' bars with indices 2 through 7.
            Case 10
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 8)
                    Case 8
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 8)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 8)
                End Select
            ' For four bars, ID 11 picks indices 4 and 8 out of 11. From here on, the full layouts
            ' follow the ID directly.
            Case 11
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 11)
                    Case 11
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 11)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 11)
                End Select
            Case 12
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 12)
                    Case 12
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 12)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 12)
                End Select
            Case 13
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 13)
                    Case 13
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 13)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 13)
                End Select
            Case 14
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 14)
                    Case 14
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 14)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 14)
                End Select
            Case 15
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 15)
                    Case 15
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 15)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 15)
                End Select
            ' For four bars, ID 16 picks indices 6 and 11 out of 16.
            Case 16
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 16)
                    Case 16
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 16)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 15, 16)
                End Select
            Case 17
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 17)
                    Case 17
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 15, 17)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 16, 17)
                End Select
            Case 18
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 18)
                    Case 18
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 15, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 16, 18)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 17, 18)
                End Select
            Case 19
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 19)
                    Case 19
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 15, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 16, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 17, 19)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 18, 19)
                End Select
            ' ID 20 is the last case. An ID above 20 or below 1 matches nothing and leaves only
            ' the nodes drawn before this Select Case.
            Case 20
                Select Case tIBar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 20)
                    Case 20
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 2, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 3, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 4, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 5, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 6, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 7, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 8, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 9, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 10, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 11, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 12, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 13, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 14, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 15, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 16, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 17, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 18, 20)
                        Add_SNode_by_ID_with_Line(bSS, bEE, bYY, bHH, 19, 20)
                End Select
        End Select
        ' The leader runs right from oT and stops 0.5*|bHH| short of bEE. For example, bEE 110 and
        ' bHH -43 end it at 88.5. The quantity test matches the one that chose between end nodes
        ' and a centre node, so the leader always ends near a node that was drawn.
        If tIBar.C_Quantity > 1 Then
            Add_Line(oT, bYY + bHH, bEE - 0.5 * Math.Abs(bHH), bYY + bHH, LA_KHAC())
        Else
            ' With one bar, the leader stops the same distance short of the centre node at Xo.
            Add_Line(oT, bYY + bHH, Xo - 0.5 * Math.Abs(bHH), bYY + bHH, LA_KHAC())
        End If
        ' The text starts 0.4 text heights right of the leader start and sits 0.32 text heights
        ' above the leader line. It joins the quantity, the AutoCAD %%c control code for the
        ' diameter sign, and B_Fi; for example, quantity 3 and B_Fi 20 give 3%%c20, which shows as
        ' 3, the diameter sign, then 20.
        Add_Text_L_SMText(oT + 0.4 * SYS_D_TextH_SM, bYY + bHH + 0.32 * SYS_D_TextH_SM, tIBar.C_Quantity & "%%c" & tIBar.B_Fi)
        'THEP MUC
        Dim oD@
        ' The loop draws one label mark per entry of A_Label. An empty list draws none.
        For i = 0 To tIBar.A_Label.Count - 1
            ' The marks step left in strides of two text heights, starting one text height left of
            ' oT. For example, text height 2.5 and oT -200 put the first mark at -202.5 and the
            ' second at -207.5.
            oD = oT - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            ' Every mark uses the leader's own y, bYY + bHH, so the marks line up along the
            ' leader.
            Add_SoThep(oD, bYY + bHH, tIBar.A_Label(i))
        Next
    End Sub

#End Region


#End Region


End Module
