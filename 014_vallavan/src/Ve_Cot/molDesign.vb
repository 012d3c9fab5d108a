' Fills in default reinforcement for one column, story group by story group.
' Column_AutoDesign_by_ID picks the groups flagged A_Exist and E_New, and for each one
' Column_AutoDesign_Ex sets main bar counts from the section size and then derives sub-stirrup
' layouts from those counts. The steps share state only through the global arrays
' Data_Column_Properties_List, Data_Column_List, Data_Column_Stirrup_X_List and
' Data_Column_Stirrup_Y_List, indexed from 1 by column ID and story group, plus the SYS_DESIGN
' default sizes. Bars must come before stirrups, because the stirrup step reads the E_nCx and
' F_nCy that the bar step writes.
Namespace Ve_Cot

    Friend Module molDesign

        ''' <summary>
        ''' Walks story groups 1 to Data_Story_Group_Num and runs a full bar and stirrup pass only
        ''' for groups that have both A_Exist and E_New set. Other groups are left untouched.
        ''' </summary>
        Public Sub Column_AutoDesign_by_ID(ByVal Col_ID As Integer)

            Dim GNum As Integer = Data_Story_Group_Num

            For i As Integer = 1 To GNum

                With Data_Column_Properties_List(Col_ID, i)

                    If (.A_Exist) Then

                        If (.E_New) Then

                            Call Column_AutoDesign_Ex(Col_ID, i)
                            Debug.Print("Column_AutoDesign_by_ID: Col_ID=" & Col_ID & " i=" & i)

                        End If


                    End If


                End With

            Next


        End Sub


        ''' <summary>
        ''' Swapping these calls would size stirrups from stale counts. With counts still at zero,
        ''' the stirrup step places no sub stirrups.
        ''' </summary>
        Public Sub Column_AutoDesign_Ex(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)

            Call Column_AutoDesign_Bar_Ex(Col_ID, GStory_ID)
            Call Column_AutoDesign_Stirrup(Col_ID, GStory_ID)

        End Sub

        ''' <summary>
        ''' GStory_ID is not read here. Every story group whose E_nCx and F_nCy are not both
        ''' positive gets counts, so a group given counts earlier, even by an earlier call in the
        ''' same loop, keeps them.
        ''' </summary>
        Public Sub Column_AutoDesign_Bar_Ex(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)

            With Data_Column_List(Col_ID)

                Dim GNum As Integer = Data_Story_Group_Num

                For i As Integer = 1 To GNum

                    With Data_Column_Properties_List(Col_ID, i)

                        If (.C_Bar.E_nCx > 0 And .C_Bar.F_nCy > 0) Then

                            Continue For  ' Next i

                        End If

                        ' Each section side is divided by 90 and floored to give a bar count for
                        ' that side. For example, W1 = 400 gives Int(4.44) = 4 and H1 = 600 gives
                        ' 6, while a side of 0 gives 0.
                        Dim W1 As Decimal = .B_Section.A_Cx
                        Dim H1 As Decimal = .B_Section.B_Cy

                        Dim BW As Integer = Int(CDec(W1) / 90)
                        Dim BH As Integer = Int(CDec(H1) / 90)

                        ' A count above 5 is lowered by one when NUMBER_Check_So_Chan returns True
                        ' for it. For example, 6 becomes 5 if the check passes for 6, and counts
                        ' of 5 or less are never adjusted.
                        If (NUMBER_Check_So_Chan(BW) And BW > 5) Then

                            BW -= 1

                        End If

                        If (NUMBER_Check_So_Chan(BH) And BH > 5) Then

                            BH -= 1

                        End If

                        ' For columns not flagged F_Rectangle, the X count is tripled and then
                        ' lowered by one when NUMBER_Check_So_Chan rejects the tripled value, so 4
                        ' becomes 12 and stays 12 if the check passes. The Y count is left as
                        ' computed.
                        If (Data_Column_List(Col_ID).F_Rectangle = False) Then

                            BW *= 3

                            If (NUMBER_Check_So_Chan(BW) = False) Then

                                BW -= 1

                            End If

                        End If


                        ' Only groups not skipped above reach this point. For them the layout
                        ' type, the main diameter from SYS_DESIGN_Bar_Fi_Main and the sub-diameter
                        ' flag are overwritten along with both counts.
                        .C_Bar.A_Kieu_Bo_Tri = 1 ' BT_VUONG
                        .C_Bar.B_Fi_Main = SYS_DESIGN_Bar_Fi_Main
                        .C_Bar.D_Fi_Use_Sub = False
                        .C_Bar.E_nCx = BW
                        .C_Bar.F_nCy = BH


                    End With

                Next


            End With


        End Sub

        ''' <summary>
        ''' Turns one group's bar counts into sub-stirrup entries, X from E_nCx and Y from F_nCy, by
        ''' identical rules. Type 1 entries name two bar IDs and type 2 entries name one. The sub
        ''' counts are reset to 0 first, so a side with 4 or fewer bars ends with no sub stirrups.
        ''' </summary>
        Public Sub Column_AutoDesign_Stirrup(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)

            With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar

                Dim W1 As Integer = .E_nCx
                Dim H1 As Integer = .F_nCy

                ' Subtracting 2.9 rather than 3 leaves the quotient at .05 or .55, never an exact
                ' half, so Math.Round's direction is fixed and BW equals W1 \ 2 - 1. For example,
                ' 5 gives 1.05 → 1, 6 gives 1.55 → 2, 8 gives 2.55 → 3 and 11 gives 4.05 → 4.
                Dim BW As Integer = Math.Round((W1 - 2.9) / 2, 0)
                Dim BH As Integer = Math.Round((H1 - 2.9) / 2, 0)

                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = 0
                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = 0

                ' W1 > 4 makes BW at least 1, and BW values of 1 to 3 (W1 from 5 to 10) use the
                ' fixed layouts below.
                If (W1 > 4) Then

                    Select Case BW

                        Case 0

                            ' GIU NO NGUYEN

                        Case 1

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = 1

                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = 2
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3

                        Case 2

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = 1

                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = 1
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 5


                        Case 3

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = 2

                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = 1
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 7

                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 2).B_Type = 2
                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 2).C_Bar_ID_1 = 5


                        ' From BW = 4 (W1 of 11 or more) entries are generated, with each pair on
                        ' bar IDs 1 + 2i and 3 + 2i as i steps by 2, so list index (i + 1) / 2
                        ' runs 1, 2, 3 and so on.
                        Case Else

                            If (NUMBER_Check_So_Chan(BW)) Then

                                ' This branch makes BW / 2 pair entries. For example, BW = 4 gives
                                ' G_Sub_Nx = 2, with entry 1 on bars 3 and 5 and entry 2 on bars 7
                                ' and 9.
                                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = (BW / 2)

                                For i As Integer = 1 To BW - 1 Step 2

                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                Next

                            Else

                                ' G_Sub_Nx becomes (BW + 1) / 2, such as 3 for BW = 5 or 4 for BW
                                ' = 7. The entries are pairs at both ends around a middle group,
                                ' whose shape depends on NUMBER_Check_So_Chan((BW - 1) / 2).
                                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx = (BW / 2 + 0.5)

                                If (NUMBER_Check_So_Chan((BW - 1) / 2)) Then

                                    ' Traced with BW = 5 on this branch, the loop runs only i = 1,
                                    ' giving entry 1 on bars 3 and 5. Entry (5 - 1) / 4 + 1 = 2 is
                                    ' a single on bar 7, and the last loop runs i = 4, giving
                                    ' entry 3 on bars 9 and 11, which makes the 3 entries counted
                                    ' above.
                                    For i As Integer = 1 To (BW - 1) / 2 Step 2

                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                    Next


                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 1) / 4 + 1).B_Type = 2
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 1) / 4 + 1).C_Bar_ID_1 = 2 + BW


                                    For i As Integer = (BW - 1) / 2 + 2 To BW Step 2

                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).B_Type = 1
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).D_Bar_ID_2 = 3 + 2 * i

                                    Next


                                Else

                                    ' Traced with BW = 7 on this branch, i = 1 gives entry 1 on
                                    ' bars 3 and 5. Entry 2 pairs bars 7 and 11 around entry 3, a
                                    ' single on bar 9, and then i = 6 gives entry 4 on bars 13 and
                                    ' 15, matching G_Sub_Nx = 4.
                                    For i As Integer = 1 To (BW - 3) / 2 Step 2

                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                    Next

                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 3) / 4 + 1).B_Type = 1
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 3) / 4 + 1).C_Bar_ID_1 = BW
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 3) / 4 + 1).D_Bar_ID_2 = 4 + BW

                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 3) / 4 + 2).B_Type = 2
                                    Data_Column_Stirrup_X_List(Col_ID, GStory_ID, (BW - 3) / 4 + 2).C_Bar_ID_1 = 2 + BW


                                    For i As Integer = (BW + 1) / 2 + 2 To BW Step 2

                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).B_Type = 1
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i / 2 + 1).D_Bar_ID_2 = 3 + 2 * i

                                    Next

                                End If


                            End If

                    End Select

                End If


                ' The Y block repeats the X rules with F_nCy, BH, H_Sub_Ny and
                ' Data_Column_Stirrup_Y_List, so any change to the layout rules has to be made in
                ' both blocks to keep them in step.
                If (H1 > 4) Then

                    Select Case BH

                        Case 0

                            ' GIU NO NGUYEN

                        Case 1

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = 1

                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = 2
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3

                        Case 2

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = 1

                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = 1
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 5


                        Case 3

                            Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = 2

                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = 1
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 7

                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 2).B_Type = 2
                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 2).C_Bar_ID_1 = 5


                        Case Else

                            If (NUMBER_Check_So_Chan(BH)) Then

                                ' For example, BH = 6 gives H_Sub_Ny = 3, with entries on bars 3
                                ' and 5, 7 and 9, and 11 and 13.
                                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = (BH / 2)

                                For i As Integer = 1 To BH - 1 Step 2

                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                Next

                            Else

                                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny = (BH / 2 + 0.5)

                                If (NUMBER_Check_So_Chan((BH - 1) / 2)) Then

                                    For i As Integer = 1 To (BH - 1) / 2 Step 2

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                    Next


                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 1) / 4 + 1).B_Type = 2
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 1) / 4 + 1).C_Bar_ID_1 = 2 + BH


                                    For i As Integer = (BH - 1) / 2 + 2 To BH Step 2

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).B_Type = 1
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).D_Bar_ID_2 = 3 + 2 * i

                                    Next


                                Else

                                    For i As Integer = 1 To (BH - 3) / 2 Step 2

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).B_Type = 1
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (i + 1) / 2).D_Bar_ID_2 = 3 + 2 * i

                                    Next


                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 3) / 4 + 1).B_Type = 1
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 3) / 4 + 1).C_Bar_ID_1 = BH
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 3) / 4 + 1).D_Bar_ID_2 = 4 + BH

                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 3) / 4 + 2).B_Type = 2
                                    Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, (BH - 3) / 4 + 2).C_Bar_ID_1 = 2 + BH


                                    ' This loop starts past the middle pair and single, for
                                    ' example at i = 6 for BH = 7, which writes the last entry at
                                    ' index 4.
                                    For i As Integer = (BH + 1) / 2 + 2 To BH Step 2

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).B_Type = 1
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i / 2 + 1).D_Bar_ID_2 = 3 + 2 * i

                                    Next

                                End If


                            End If

                    End Select

                End If
                '==========================

                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main = SYS_DESIGN_Stirrup_Fi_Main
                ' The stirrup sizes and F_Sub_A come from the SYS_DESIGN settings on every call,
                ' including groups that end with no sub stirrups in either direction.
                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi = SYS_DESIGN_Stirrup_Fi_Sub
                Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A = SYS_DESIGN_Stirrup_A_Sub

            End With



        End Sub


    End Module

End Namespace
