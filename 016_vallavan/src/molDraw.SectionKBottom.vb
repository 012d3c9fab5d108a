' Adds one section's bottom C_KBar bar group to the drawing. It first works out an inset bar line
' from the section's scaled width and height, then places the bar nodes along it, and finally
' draws a leader line with a count-and-diameter text and a row of bar labels. The routine keeps no
' state of its own: it reads the module-level settings SYS_Draw_Scale, SYS_Draw_Scale_factor,
' SYS_Bar_Ao, SYS_D_TextH_SM and MD_N, and passes all geometry to the module's Add_ helpers. Which
' index-and-count pairs reach the node helper depends on both the bar count and the caller's
' tBarCapa_ID. The vertical offset of the leader and labels depends on whether the same bottom
' layer also holds D_K3Bar and B_MBar bars.
Partial Module molDraw
#Region "Section Draw"
    ''' <summary>
    ''' Draws the bottom C_KBar group of tSection at (Xo, Yo). SY is measured from Yo - H, so the
    ''' bars sit one full section height away from Yo. tBar.B_Bottom must supply C_KBar, D_K3Bar and
    ''' B_MBar. tBarCapa_ID picks the node pattern, and values outside 1 to 20 add no nodes beyond
    ''' the first ones.
    ''' </summary>
    Public Sub Draw_Section_Bar_K_Bottom(Xo As Decimal, Yo As Decimal, tSection As Section_Info, tBar As Section_Bar_Info, tBarCapa_ID As Integer)
        ' This inset is fixed at 15 units at scale 25, so SYS_Draw_Scale 25 gives 15 and
        ' SYS_Draw_Scale 50 gives 30. Both insets scale with SYS_Draw_Scale / 25, while B and H
        ' scale with SYS_Draw_Scale_factor, so changing one scale setting moves the insets
        ' independently of the section size.
        Dim Bar_Coord_Ymin1 As Decimal = 15 * SYS_Draw_Scale / 25
        ' This second inset follows SYS_Bar_Ao with the same scaling. It is added to the inset
        ' above in SX, DX, SY and in both negative DY formulas.
        Dim Bar_Coord_Ymin As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25

        Dim tBar_Info As Bar_Info

        ' Width and height in drawing units: A_B sets the horizontal extent and B_H the vertical
        ' one.
        Dim B As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H As Decimal = tSection.B_H * SYS_Draw_Scale_factor

        ' Only C_KBar is drawn by this routine. D_K3Bar and B_MBar from the same bottom layer are
        ' read below only to choose DY.
        tBar_Info = tBar.B_Bottom.C_KBar

        ' SX and DX mirror each other about Xo. For example, with Xo 0, B 300 and insets 15 + 25 =
        ' 40, SX is -110 and DX is 110. A section narrower than twice the combined inset makes SX
        ' larger than DX.
        Dim SX = Xo - (B / 2) + Bar_Coord_Ymin1 + Bar_Coord_Ymin
        Dim DX = Xo + (B / 2) - Bar_Coord_Ymin1 - Bar_Coord_Ymin
        ' SY is the bottom face Yo - H moved by both insets plus MD_N. With Yo 0, H 400, insets 40
        ' and MD_N 5, SY is -355.
        Dim SY As Decimal = Yo - H + Bar_Coord_Ymin1 + Bar_Coord_Ymin + MD_N
        ' DY goes with SY to every node call and also sets the leader and label height at SY + DY.
        ' By default it is simply MD_N.
        Dim DY As Decimal = MD_N
        ' When D_K3Bar bars exist, DY turns negative, so the leader and labels move to the other
        ' side of SY. How far they move depends on whether B_MBar also has bars.
        If tBar.B_Bottom.D_K3Bar.C_Quantity > 0 Then
            If tBar.B_Bottom.B_MBar.C_Quantity = 0 Then
                ' With no B_MBar bars, 1.2 + 2 small text heights are added. For MD_N 5, insets 40
                ' and SYS_D_TextH_SM 2.5, DY = -(5 + 40 + 3 + 5) = -53.
                DY = -(MD_N + Bar_Coord_Ymin1 + Bar_Coord_Ymin + 1.2 * SYS_D_TextH_SM + 2 * SYS_D_TextH_SM)
            Else
                ' With B_MBar bars present, two more text heights are added, so the same numbers
                ' give -(5 + 40 + 3 + 10) = -58.
                DY = -(MD_N + Bar_Coord_Ymin1 + Bar_Coord_Ymin + 1.2 * SYS_D_TextH_SM + 4 * SYS_D_TextH_SM)
            End If
        End If

        ' This is the leader's start x, seven small text heights left of the section's left face:
        ' Xo 0, B 300 and SYS_D_TextH_SM 2.5 give -167.5. This value and DY are computed before
        ' the quantity check, so a zero or negative C_Quantity exits with nothing drawn.
        Dim ToaDo_Ghilao = Xo - (B / 2) - (SYS_D_TextH_SM * 7)

        'Is there any bar ?
        If tBar_Info.C_Quantity < 1 Then Exit Sub

        'A single bar is drawn at the centre
        If tBar_Info.C_Quantity > 1 Then
            ' Every count above one first gets index 1 of 2 and index 2 of 2 on the shared SX, DX,
            ' SY, DY. The tBarCapa_ID branches below only add further index/count pairs on top of
            ' these two.
            Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 1, 2)
            Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 2)
        Else
            ' The single-bar call is given Xo in place of the SX..DX span and receives no index or
            ' count.
            Add_SNode_with_Line(Xo, SY, DY)
        End If

        ' Each capacity branch passes pairs with a count fixed for that branch. When C_Quantity
        ' equals that count, indices 2 to count - 1 are added. Any C_Quantity a branch does not
        ' list adds nothing, which leaves only the two calls above.
        Select Case tBarCapa_ID
            Case 1
                Select Case tBar_Info.C_Quantity
                    ' Capacity 1 reacts only to three bars.
                    Case 3
                        ' Three bars add index 2 of 3 to the 1-of-2 and 2-of-2 pair.
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 3)
                End Select

            ' Capacities 2 and 3 share one pattern: four bars add index 2 and index 3 of 4.
            Case 2, 3
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 4)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 4)
                End Select

            Case 4
                Select Case tBar_Info.C_Quantity
                    ' Under capacity 4, four bars use count 5 and add indices 2 and 4, skipping 3.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 5)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 5)
                    ' Five bars fill indices 2 to 4 of 5.
                    Case 5
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 5)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 5)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 5)
                End Select

            Case 5
                Select Case tBar_Info.C_Quantity
                    ' Capacity 5 also uses count 5, but three bars add only index 3 of 5.
                    Case 3
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 5)
                    ' Five bars add the same three pairs as capacity 4 with five bars.
                    Case 5
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 5)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 5)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 5)
                End Select

            Case 6
                Select Case tBar_Info.C_Quantity
                    ' From capacity 6 on, a four-bar count adds two interior indices of the branch
                    ' count. Here those are indices 3 and 4 of 6.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 6)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 6)
                    ' A full count of six adds every index from 2 to 5 of 6.
                    Case 6
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 6)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 6)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 6)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 6)
                End Select

            Case 7
                Select Case tBar_Info.C_Quantity
                    ' Capacity 7 with four bars adds indices 3 and 5 of 7.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 7)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 7)
                    Case 7
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 7)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 7)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 7)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 7)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 7)
                End Select

            ' Capacity 8 uses count 9. Four bars add indices 4 and 6 of 9, and the full branch
            ' fires only when C_Quantity is 9.
            Case 8
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 9)
                    ' Nine bars add indices 2 to 8 of 9. Eight bars match neither case, so they
                    ' keep only the first two calls.
                    Case 9
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 9)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 9)
                End Select

            ' Capacity 9 uses count 10: four bars add indices 4 and 7, and ten bars add indices 2
            ' to 9.
            Case 9
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 10)
                    Case 10
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 10)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 10)
                End Select

            ' Capacity 10 uses count 8. Four bars add indices 3 and 6 of 8, and ten bars match
            ' neither case.
            Case 10
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 8)
                    ' Eight bars add indices 2 to 7 of 8.
                    Case 8
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 8)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 8)
                End Select

            ' From capacity 11 through 20, the count passed equals the capacity value. Four bars
            ' add the two listed indices, and a full count adds indices 2 to count - 1.
            Case 11
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 11)
                    Case 11
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 11)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 11)
                End Select

            Case 12
                Select Case tBar_Info.C_Quantity
                    ' Capacity 12 with four bars adds indices 5 and 8 of 12.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 12)
                    Case 12
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 12)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 12)
                End Select

            Case 13
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 13)
                    Case 13
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 13)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 13)
                End Select

            Case 14
                Select Case tBar_Info.C_Quantity
                    ' Capacity 14 with four bars adds indices 5 and 10 of 14.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 14)
                    Case 14
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 14)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 14)
                End Select

            Case 15
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 15)
                    Case 15
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 15)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 15)
                End Select

            Case 16
                Select Case tBar_Info.C_Quantity
                    ' Capacity 16 with four bars adds indices 6 and 11 of 16.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 16)
                    Case 16
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 16)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 15, 16)
                End Select

            Case 17
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 17)
                    Case 17
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 15, 17)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 16, 17)
                End Select

            Case 18
                Select Case tBar_Info.C_Quantity
                    ' Capacity 18 with four bars adds indices 7 and 12 of 18.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 18)
                    Case 18
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 15, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 16, 18)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 17, 18)
                End Select

            Case 19
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 19)
                    Case 19
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 15, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 16, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 17, 19)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 18, 19)
                End Select

            Case 20
                Select Case tBar_Info.C_Quantity
                    ' Capacity 20 with four bars adds indices 7 and 14 of 20. Twenty bars add
                    ' indices 2 to 19.
                    Case 4
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 20)
                    Case 20
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 2, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 3, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 4, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 5, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 6, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 7, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 8, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 9, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 10, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 11, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 12, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 13, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 14, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 15, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 16, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 17, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 18, 20)
                        Add_SNode_by_ID_with_Line(SX, DX, SY, DY, 19, 20)
                End Select

            ' A capacity of 0, a negative value or one above 20 adds nothing here. The nodes
            ' placed before the Select remain.
            Case Else

        End Select

        ' The leader runs along y = SY + DY from ToaDo_Ghilao and stops half of |DY| short of the
        ' relevant bar x. Math.Abs keeps the stop on the left side of that x whether DY is MD_N or
        ' one of the negative values.
        If tBar_Info.C_Quantity > 1 Then
            ' For several bars it stops short of DX: with DY -53 and DX 110, it ends at 83.5.
            Add_Line(ToaDo_Ghilao, SY + DY, DX - 0.5 * Math.Abs(DY), SY + DY, LA_KHAC)
        Else
            ' For one bar it stops short of Xo instead: with Xo 0 and DY 5, it ends at -2.5.
            Add_Line(ToaDo_Ghilao, SY + DY, Xo - 0.5 * Math.Abs(DY), SY + DY, LA_KHAC)
        End If
        ' The text starts 0.4 small text heights right of the leader start and sits 0.32 text
        ' heights above the leader line. The string is the count, "%%c" and B_Fi joined together,
        ' so 4 and 20 give "4%%c20"; CAD text renders %%c as a diameter sign.
        Add_Text_L_SMText(ToaDo_Ghilao + 0.4 * SYS_D_TextH_SM, SY + DY + 0.32 * SYS_D_TextH_SM, tBar_Info.C_Quantity & "%%c" & tBar_Info.B_Fi)

        ' One label is drawn per A_Label entry. An empty list makes the range 0 To -1, so no
        ' labels are drawn.
        For i = 0 To tBar_Info.A_Label.Count - 1
            ' Labels step leftward from the leader start: the first is one text height left, and
            ' each next one is two text heights further. With ToaDo_Ghilao -167.5 and a text
            ' height of 2.5, they land at -170, -175 and -180.
            Dim DM = ToaDo_Ghilao - SYS_D_TextH_SM - 2 * i * SYS_D_TextH_SM
            ' Every label uses the leader's own y, SY + DY, so moving DY moves the line, the text
            ' and the labels together.
            Call Add_SoThep(DM, SY + DY, tBar_Info.A_Label(i))
        Next

    End Sub
#End Region
End Module
