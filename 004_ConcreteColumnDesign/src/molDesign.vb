' Automatically sizes a column's longitudinal bar counts and lays out its sub stirrups for one
' story group, or for every story group of a column whose A_Exist flag is set.
' Column_AutoDesign_by_ID walks groups 1 to Data_Story_Group_Num and hands each existing one to
' Column_AutoDesign_Ex, which runs the bar step and then the stirrup step. All results are written
' into the shared arrays Data_Column_Properties_List, Data_Column_Stirrup_X_List and
' Data_Column_Stirrup_Y_List, indexed by column and group. The stirrup step reads the bar counts
' E_nCx and F_nCy that the bar step writes, so the two must run in that order.
Option Strict On
Option Explicit On
Module molDesign
    ''' <summary>
    ''' Groups whose A_Exist is False are skipped and keep whatever bar and stirrup data they
    ''' already hold.
    ''' </summary>
    Public Sub Column_AutoDesign_by_ID(ByVal Col_ID As Integer)
        For GStory_ID = 1 To Data_Story_Group_Num
            If Data_Column_Properties_List(Col_ID, GStory_ID).A_Exist = True Then
                Column_AutoDesign_Ex(Col_ID, GStory_ID)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Order matters here: Column_AutoDesign_Stirrup derives its sub counts from E_nCx and F_nCy,
    ''' so running it first would lay out stirrups from stale bar counts.
    ''' </summary>
    Public Sub Column_AutoDesign_Ex(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        '2. Design the longitudinial for each story group
        '2.1 AutoDesign Column Bar with TCVN 5574-2012 and ACI 318
        Column_AutoDesign_Bar_Ex(Col_ID, GStory_ID)

        '3. Bo tri thep
        Column_AutoDesign_Stirrup(Col_ID, GStory_ID)
    End Sub
    Public Sub Column_AutoDesign_Bar_Ex(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        '1. Design Longitudinial space bar
        For GStory_ID2 = GStory_ID To GStory_ID
            ' The enclosing loop runs exactly once, for GStory_ID itself.
            With Data_Column_Properties_List(Col_ID, GStory_ID2)
                Dim Cx As Decimal = .B_Section.A_Cx
                Dim Cy As Decimal = .B_Section.B_Cy

                'Calculate num of bar
                Dim numBar_X As Integer = CInt(Int(Cx / 90))
                ' Bars per side are one per 90 units of section size, truncated by Int: Cx = 500
                ' gives Int(5.56) = 5 and Cx = 850 gives Int(9.44) = 9; a side under 90 gives
                ' zero.
                Dim numBar_Y As Integer = CInt(Int(Cy / 90))

                ' A count above 5 for which NUMBER_Check_So_Chan returns True is lowered by one,
                ' so with Cx = 600, Int(6.67) = 6 becomes 5 if NUMBER_Check_So_Chan(6) is True;
                ' counts of 5 or less are never changed, and And evaluates both operands.
                If NUMBER_Check_So_Chan(numBar_X) = True And numBar_X > 5 Then numBar_X -= 1
                If NUMBER_Check_So_Chan(numBar_Y) = True And numBar_Y > 5 Then numBar_Y -= 1

                'Save data 
                .C_Bar.A_Kieu_Bo_Tri = SYS_ID_BAR_KIEU_BO_TRI_01_DEU
                ' Layout type, main diameter and the sub flag are the same fixed values for every
                ' column and group; only the two counts depend on the section.
                .C_Bar.B_Fi_Main = SYS_DESIGN_Bar_Fi_Main
                .C_Bar.D_Fi_Use_Sub = False
                ' E_nCx and F_nCy are what Column_AutoDesign_Stirrup reads back to size the sub
                ' stirrups.
                .C_Bar.E_nCx = numBar_X
                .C_Bar.F_nCy = numBar_Y
            End With
        Next
    End Sub
    ''' <summary>
    ''' Works only from the counts already stored in C_Bar, so they must be filled for this column
    ''' and group before the call.
    ''' </summary>
    Public Sub Column_AutoDesign_Stirrup(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        '1. Stiruups Use 1 Type For 3 Group Story

        '1.1. Design Num of a1, a2 for Cx direction
        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            Dim Nx As Integer = .E_nCx
            Dim Ny As Integer = .F_nCy
            ' Math.Round rounds half to even, but (N - 2.9) / 2 ends near .05 or .55, so no tie
            ' arises: Nx = 5 gives 1.05 → 1, Nx = 6 gives 1.55 → 2, Nx = 7 gives 2 and Nx = 8
            ' gives 3, one more sub for every two extra bars.
            Dim Num_Sub_X As Integer = CInt(System.Math.Round((Nx - 2.9) / 2, 0))
            Dim Num_Sub_Y As Integer = CInt(System.Math.Round((Ny - 2.9) / 2, 0))
            With Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup
                ' Counts are reset before any case runs, so a side with 4 or fewer bars, or case
                ' 0, ends with zero subs; list entries past the new count are not cleared and keep
                ' earlier values.
                .G_Sub_Nx = 0
                .H_Sub_Ny = 0

                '1.2. Design the Sub order In Direction X
                If Nx > 4 Then
                    With Data_Column_Properties_List(Col_ID, GStory_ID)
                        ' Each list entry is one sub stirrup: the DAIKIN type is given two bar
                        ' IDs, C_Bar_ID_1 and D_Bar_ID_2, while the DAIMOC type is given only
                        ' C_Bar_ID_1; counts 1 to 3 are written out case by case, larger counts
                        ' follow the patterns below.
                        Select Case Num_Sub_X
                            'Khong Thep A phu
                            Case 0
                            Case 1
                                .D_Stirrup.G_Sub_Nx = 1
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Case 2
                                .D_Stirrup.G_Sub_Nx = 1
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 5
                            Case 3
                                ' Three subs fit in two entries: a DAIKIN on bars 3 and 7 and a
                                ' DAIMOC on bar 5, the ID between them.
                                .D_Stirrup.G_Sub_Nx = 2
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 7
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 2).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                Data_Column_Stirrup_X_List(Col_ID, GStory_ID, 2).C_Bar_ID_1 = 5
                            Case Else
                                'Khi So A phu la So Chan
                                If NUMBER_Check_So_Chan(Num_Sub_X) = True Then
                                    ' Each DAIKIN entry takes bar IDs 1+2j and 3+2j for j = 1, 3,
                                    ' 5 … at index (j+1)/2; if NUMBER_Check_So_Chan(4) is True,
                                    ' Num_Sub_X = 4 gives count 2 with bars 3,5 and 7,9.
                                    .D_Stirrup.G_Sub_Nx = CInt(System.Math.Round(Num_Sub_X / 2))
                                    For j = 1 To Num_Sub_X - 1 Step 2
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(System.Math.Round((j + 1) / 2))).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(System.Math.Round((j + 1) / 2))).C_Bar_ID_1 = 1 + 2 * j
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(System.Math.Round((j + 1) / 2))).D_Bar_ID_2 = 3 + 2 * j
                                    Next j

                                Else '3 4 5 6 7 ...

                                    ' In this branch the entry count is Num_Sub_X/2 + 0.5, e.g. 5
                                    ' → 3 and 7 → 4, and one middle entry is placed between DAIKIN
                                    ' entries filled before and after it.
                                    .D_Stirrup.G_Sub_Nx = CInt(System.Math.Round(Num_Sub_X / 2 + 0.5))
                                    If NUMBER_Check_So_Chan(CInt((Num_Sub_X - 1) / 2)) = True Then

                                        ' Within each sub-branch the divisions used for indices
                                        ' come out whole, so CInt's half-to-even rounding does not
                                        ' shift any index.
                                        For j = 1 To CInt((Num_Sub_X - 1) / 2) Step 2
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).C_Bar_ID_1 = 1 + 2 * j
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).D_Bar_ID_2 = 3 + 2 * j
                                        Next j

                                        ' Traced with Num_Sub_X = 5, taking
                                        ' NUMBER_Check_So_Chan(2) as True: the loop above writes
                                        ' index 1 with bars 3,5, this DAIMOC goes to index
                                        ' CInt(4/4+1) = 2 on bar 7, and the next loop runs only j
                                        ' = 4, writing index 3 with bars 9,11, which fills all
                                        ' three counted entries.
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 1) / 4 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 1) / 4 + 1)).C_Bar_ID_1 = 2 + Num_Sub_X
                                        For j = CInt((Num_Sub_X - 1) / 2 + 2) To Num_Sub_X Step 2
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).C_Bar_ID_1 = 1 + 2 * j
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).D_Bar_ID_2 = 3 + 2 * j
                                        Next j
                                    Else  'So le trong truong hop So A phu l 3 4 5 7 ...
                                        For j = 1 To CInt((Num_Sub_X - 3) / 2) Step 2
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).C_Bar_ID_1 = 1 + 2 * j
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((j + 1) / 2)).D_Bar_ID_2 = 3 + 2 * j
                                        Next j
                                        ' Traced with Num_Sub_X = 7, taking
                                        ' NUMBER_Check_So_Chan(3) as False: the loop above writes
                                        ' index 1 with bars 3,5, this DAIKIN goes to index 2 with
                                        ' bars 7 and 11, the DAIMOC below goes to index 3 on bar
                                        ' 9, and the last loop runs only j = 6, writing index 4
                                        ' with bars 13,15.
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 3) / 4 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 3) / 4 + 1)).C_Bar_ID_1 = Num_Sub_X
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 3) / 4 + 1)).D_Bar_ID_2 = 4 + Num_Sub_X

                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 3) / 4 + 2)).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                        Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt((Num_Sub_X - 3) / 4 + 2)).C_Bar_ID_1 = 2 + Num_Sub_X
                                        ' The start value skips past the two middle entries, so
                                        ' these DAIKIN entries continue the 1+2j, 3+2j numbering
                                        ' from the bar after the middle pair.
                                        For j = CInt((Num_Sub_X + 1) / 2 + 2) To Num_Sub_X Step 2
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).C_Bar_ID_1 = 1 + 2 * j
                                            Data_Column_Stirrup_X_List(Col_ID, GStory_ID, CInt(j / 2 + 1)).D_Bar_ID_2 = 3 + 2 * j
                                        Next j
                                    End If
                                End If
                        End Select
                    End With
                End If
                '1.3. Design the Sub order in Direction Y
                If Ny > 4 Then
                    With Data_Column_Properties_List(Col_ID, GStory_ID)
                        ' Mirrors the X layout above using F_nCy, H_Sub_Ny and
                        ' Data_Column_Stirrup_Y_List, so any change to one direction's rules needs
                        ' the same change in the other.
                        Select Case Num_Sub_Y
                            'Khong Thep A phu
                            Case 0
                            Case 1
                                .D_Stirrup.H_Sub_Ny = 1
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                            Case 2
                                .D_Stirrup.H_Sub_Ny = 1
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 5
                            Case 3
                                .D_Stirrup.H_Sub_Ny = 2
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).C_Bar_ID_1 = 3
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 1).D_Bar_ID_2 = 7
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 2).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, 2).C_Bar_ID_1 = 5
                            Case Else
                                'Khi So A phu la So Chan
                                If NUMBER_Check_So_Chan(Num_Sub_Y) = True Then
                                    .D_Stirrup.H_Sub_Ny = CInt(System.Math.Round(Num_Sub_Y / 2))
                                    For i = 1 To Num_Sub_Y - 1 Step 2
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(System.Math.Round((i + 1) / 2))).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(System.Math.Round((i + 1) / 2))).C_Bar_ID_1 = 1 + 2 * i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(System.Math.Round((i + 1) / 2))).D_Bar_ID_2 = 3 + 2 * i
                                    Next i

                                Else '3 4 5 6 7 ...

                                    .D_Stirrup.H_Sub_Ny = CInt(System.Math.Round(Num_Sub_Y / 2 + 0.5))
                                    ' Same split as the X direction: whether NUMBER_Check_So_Chan
                                    ' accepts (Num_Sub_Y - 1) / 2 decides if the middle is one
                                    ' DAIMOC entry or a DAIKIN entry followed by a DAIMOC entry.
                                    If NUMBER_Check_So_Chan(CInt((Num_Sub_Y - 1) / 2)) = True Then

                                        For i = 1 To CInt((Num_Sub_Y - 1) / 2) Step 2
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).C_Bar_ID_1 = 1 + 2 * i
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).D_Bar_ID_2 = 3 + 2 * i
                                        Next i

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 1) / 4 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 1) / 4 + 1)).C_Bar_ID_1 = 2 + Num_Sub_Y
                                        For i = CInt((Num_Sub_Y - 1) / 2 + 2) To Num_Sub_Y Step 2
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).C_Bar_ID_1 = 1 + 2 * i
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).D_Bar_ID_2 = 3 + 2 * i
                                        Next i
                                    Else  'So le trong truong hop So A phu l 3 4 5 7 ...
                                        For i = 1 To CInt((Num_Sub_Y - 3) / 2) Step 2
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).C_Bar_ID_1 = 1 + 2 * i
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((i + 1) / 2)).D_Bar_ID_2 = 3 + 2 * i
                                        Next i
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 3) / 4 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 3) / 4 + 1)).C_Bar_ID_1 = Num_Sub_Y
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 3) / 4 + 1)).D_Bar_ID_2 = 4 + Num_Sub_Y

                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 3) / 4 + 2)).B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC
                                        Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt((Num_Sub_Y - 3) / 4 + 2)).C_Bar_ID_1 = 2 + Num_Sub_Y

                                        ' For Num_Sub_Y = 7 this runs only i = 6 and writes index
                                        ' 4 with bars 13,15, matching the count of 4 set above.
                                        For i = CInt((Num_Sub_Y + 1) / 2 + 2) To Num_Sub_Y Step 2
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).C_Bar_ID_1 = 1 + 2 * i
                                            Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, CInt(i / 2 + 1)).D_Bar_ID_2 = 3 + 2 * i
                                        Next i
                                    End If
                                End If
                        End Select
                    End With
                End If
            End With
        End With
        '2.2.
        Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main = SYS_DESIGN_Stirrup_Fi_Main
        ' Together with the line above, the stirrup diameters and the sub spacing value come from
        ' the SYS_DESIGN constants whichever case ran, including when no sub stirrups were laid
        ' out.
        Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi = SYS_DESIGN_Stirrup_Fi_Sub
        Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A = SYS_DESIGN_Stirrup_A_Sub
    End Sub
End Module
