' Builds the column steel schedule in the shared TK_Listc array, advancing TK_Numc as it appends
' or places rows. It scans every column across every story and treats a run of stories with the
' same property group and height as one block. For each block it writes a column header row, main
' bar rows "1" and an optional "1A", a perimeter stirrup row "2" and, for rectangular columns, one
' row per sub-stirrup label. The story labels of a block gather in gtext and are appended in
' parentheses to that block's header when the next block starts, or at the last column's final
' story. Thong_Ke_Clear is called before anything is appended.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Module mdlThongKe

    Sub Column_Thong_Ke_Collected()
        Thong_ke_thep_cot.Thong_Ke_Clear()
        Dim S_Dau As Integer
        ' Read under key "ObveRia\NT\TKC" with 100 as the default. Values below 10 are replaced by
        ' 100 because S_Dau is a divisor in the combined-view stirrup count.
        S_Dau = Regs.Get("ObveRia\NT\TKC", "aDauCot", 100, Nothing)
        If S_Dau < 10 Then S_Dau = 100
        Dim S_Giua As Integer
        S_Giua = Regs.Get("ObveRia\NT\TKC", "aGiuaCot", 200, Nothing)
        ' Values under 10 fall back to the 200 default here, keeping the division by S_Giua away from
        ' zero.
        If S_Giua < 10 Then S_Giua = 200
        ' Holds the labels of the stories in the current block, in bottom-to-top order.
        Dim gtext As New ArrayList
        For i1 As Integer = 1 To Data_Column_Num
            For i2 As Integer = 1 To Data_Story_Num
                ' Column properties are indexed by story group, not by story, so stories in one
                ' group share the same section and bars.
                Dim GStory_ID As Integer = Return_Story_Group_ID_by_Story_ID(i2)
                If Data_Column_Properties_List(i1, GStory_ID).A_Exist = False Then Continue For
                Dim Begin_Story As Boolean = False
                Dim End_Story As Boolean = False
                ' Index GStory_ID - 1 is also read for the lowest group, and the story lookup at
                ' i2 - 1 for the first story, so slot 0 of both tables must exist.
                If Data_Column_Properties_List(i1, GStory_ID - 1).A_Exist = False Then Begin_Story = True
                If Return_Story_Group_ID_by_Story_ID(i2) <> Return_Story_Group_ID_by_Story_ID(i2 - 1) Then Begin_Story = True
                If i2 = Data_Story_Num Then
                    End_Story = True
                Else
                    ' Below the top, a story ends a block only when the next story belongs to
                    ' another group and group GStory_ID + 1 has no entry for this column.
                    If Return_Story_Group_ID_by_Story_ID(i2 + 1) <> GStory_ID AndAlso Data_Column_Properties_List(i1, GStory_ID + 1).A_Exist = False Then End_Story = True
                End If
                Dim H_Storya As Decimal
                Dim H_Story1 As Decimal
                Dim H_Story2 As Decimal
                ' Data_Story_List(0) supplies the height below the first story.
                H_Storya = Data_Story_List(i2 - 1).B_Height
                H_Story1 = Data_Story_List(i2).B_Height
                Dim Main_Fi_Upper As Decimal
                ' On the top story H_Story2 and Main_Fi_Upper keep their zero values, which the
                ' length formulas below then use.
                If i2 < Data_Story_Num Then
                    H_Story2 = Data_Story_List(i2 + 1).B_Height
                    Main_Fi_Upper = Data_Column_Properties_List(i1, Return_Story_Group_ID_by_Story_ID(i2 + 1)).C_Bar.B_Fi_Main
                End If
                ' A story starts a new group unless the stories below and above have its height. On
                ' the top story H_Story2 stays 0, so it always starts one.
                If H_Storya <> H_Story2 OrElse H_Storya <> H_Story1 Then Begin_Story = True

                'Ve Thong Tin Cot
                If Begin_Story Then

                    'Ghi chu cot
                    TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name + " (" + Return_Story_Group_Label_by_Array(gtext) + ")"
                    ' The header written before this point for the previous block has just
                    ' received the gtext labels; gtext now restarts with this story.
                    gtext.Clear()
                    gtext.Add(Data_Story_List(i2).A_Label.Trim)

                    '_____THONG TIN CHUNG
                    TK_Numc = TK_Numc + 1
                    ' Header row: symbol 1, the column label, and the number of identical columns
                    ' as the quantity.
                    With TK_Listc(TK_Numc)
                        .A_Symbol = 1
                        .B_Name = Data_Column_List(i1).A_Label.Trim
                        .E_SL = Data_Column_List(i1).D_Quantity
                    End With

                    '__THUC THE
                    Dim Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(i1, GStory_ID)

                    'Ve That chu
                    TK_Numc = TK_Numc + 1
                    ' Row "1" holds the main bars. When a secondary diameter is used, NS1 gives
                    ' only the main-diameter bars; otherwise the total bar count from
                    ' G_Tong_So_Luong_Thep is used.
                    With TK_Listc(TK_Numc)
                        .A_Symbol = 2
                        .B_Name = "1"
                        .D_Fi = Column_Properties.C_Bar.B_Fi_Main
                        .E_SL = Column_Properties.C_Bar.NS1(i1)
                        If Data_Column_Properties_List(i1, GStory_ID).C_Bar.D_Fi_Use_Sub = False Then .E_SL = Column_Properties.C_Bar.G_Tong_So_Luong_Thep(i1)

                        ' Bars that continue upward are type 1. With a mid-height lap and H1 = H2
                        ' = 3300, a lap factor of 30 and Fi 20, L2 = 1650 + 1650 + 600 = 3900.
                        ' With a lap at the floor it is H1 plus the factor times the upper story's
                        ' main diameter.
                        If End_Story = False Then
                            .C_Type = 1
                            If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
                                .G_L2 = Convert.ToInt32(H_Story1 / 2 + H_Story2 / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi)
                            Else
                                .G_L2 = Convert.ToInt32(H_Story1 + SYS_Chieu_Dai_Noi_Thep * Main_Fi_Upper)
                            End If
                        Else
                            ' Bars that stop here are type 5 with a 10·Fi hook, so Fi 20 gives
                            ' F_L1 = 200. Mid-lap: 1650 + (30 + 5)·20 - 30 = 2320 for H1 3300.
                            ' Floor lap: 3300 - 30 = 3270.
                            .C_Type = 5
                            .F_L1 = .D_Fi * 10

                            'Noi Thep
                            If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
                                .G_L2 = Convert.ToInt32(H_Story1 / 2 + (SYS_Chieu_Dai_Noi_Thep + 5) * .D_Fi - 30)
                            Else
                                .G_L2 = Convert.ToInt32(H_Story1 - 30)
                            End If
                        End If
                    End With

                    ' Row "1A" is written only when the group uses a secondary bar diameter, with
                    ' NS2 as its count.
                    If Data_Column_Properties_List(i1, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                        'Ve That chu phu
                        TK_Numc = TK_Numc + 1
                        With TK_Listc(TK_Numc)
                            .A_Symbol = 2
                            .B_Name = "1A"
                            If Column_Properties.C_Bar.D_Fi_Use_Sub Then
                                .D_Fi = Column_Properties.C_Bar.C_Fi_Sub
                            Else
                                .D_Fi = Column_Properties.C_Bar.B_Fi_Main
                            End If

                            .E_SL = Column_Properties.C_Bar.NS2(i1)

                            If End_Story = False Then
                                .C_Type = 1
                                If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
                                    .G_L2 = Convert.ToInt32(H_Story1 / 2 + H_Story2 / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi)
                                Else
                                    .G_L2 = Convert.ToInt32(H_Story1 + SYS_Chieu_Dai_Noi_Thep * Main_Fi_Upper)
                                End If
                            Else
                                .C_Type = 5
                                .F_L1 = .D_Fi * 10

                                'Noi Thep
                                If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
                                    ' For ending "1A" bars with H1 3300, Fi 16 and a lap factor of
                                    ' 30, mid-lap gives 1650 - 80 - 30 = 1540 and floor lap gives
                                    ' 3300 - 40·16 - 30 = 2630. These differ from the row "1"
                                    ' lengths for the same story.
                                    .G_L2 = Convert.ToInt32(H_Story1 / 2 - 5 * .D_Fi - 30)
                                Else
                                    .G_L2 = Convert.ToInt32(H_Story1 - (SYS_Chieu_Dai_Noi_Thep + 10) * .D_Fi - 30)
                                End If
                            End If
                        End With
                    End If

                    'Ve That duong
                    TK_Numc = TK_Numc + 1
                    With TK_Listc(TK_Numc)
                        .A_Symbol = 2
                        .B_Name = "2"
                        ' Row "2" is the perimeter stirrup, shape 13 for rectangular columns and
                        ' shape 15 otherwise.
                        .C_Type = If(Data_Column_List(i1).F_Rectangle, 13, 15)
                        .D_Fi = Column_Properties.D_Stirrup.A_Fi_Main

                        If SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan Then
                            ' The count depends on the elevation style. NhaDan: Int((3300 - 100) /
                            ' 150) + 1 = 22. CombineBoth: 2·GetL1/S_Dau + GetL2/S_Giua, so 800 and
                            ' 1700 with the defaults give 16 + 8.5, which CInt rounds to even as
                            ' 24. Otherwise: Int(3300 / 133) + 1 = 25.
                            .E_SL = Convert.ToInt32(Int((H_Story1 - 100) / 150) + 1)
                        ElseIf SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth Then
                            .E_SL = CInt(2 * GetL1(i1, i2) / S_Dau + GetL2(i1, i2) / S_Giua)
                        Else
                            .E_SL = Convert.ToInt32(Int(H_Story1 / 133) + 1)
                        End If

                        If Data_Column_List(i1).F_Rectangle Then
                            ' Rectangular stirrup legs are the section sides less 50. A circular
                            ' stirrup uses diameter P_D = Cx - 50.
                            .F_L1 = Convert.ToInt32(Column_Properties.B_Section.B_Cy - 50)
                            .G_L2 = Convert.ToInt32(Column_Properties.B_Section.A_Cx - 50)
                            .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                        Else
                            .P_D = Convert.ToInt32(Column_Properties.B_Section.A_Cx - 50)
                            .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                        End If
                    End With

                    If Data_Column_List(i1).F_Rectangle Then

                        ' Sub-stirrup rows are placed at this base plus their label. The extra 1
                        ' for a "1A" row keeps label 2 aligned with row "2" when the lookup
                        ' returns the block's header row.
                        Dim Start_Index_of_Stirrup_Table As Integer = Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(TK_Numc) + If(Data_Column_Properties_List(i1, GStory_ID).C_Bar.D_Fi_Use_Sub, 1, 0)

                        Dim ns, Ghi_Chu_ID, Ghi_Chua_ID As Integer
                        Dim Co_Ghi_Chu As Boolean

                        'Cac That De X
                        With Column_Properties.D_Stirrup
                            For ns = 1 To .G_Sub_Nx
                                Co_Ghi_Chu = False
                                Ghi_Chua_ID = 0
                                Dim Thep_Dai As STIRRUP_INFO = Data_Column_Stirrup_X_List(i1, GStory_ID, ns)
                                'Kiem tra xem ghi chu do da co hay khong??
                                For Ghi_Chu_ID = Start_Index_of_Stirrup_Table + 1 To TK_Numc
                                    If Thep_Dai.A_Label = Val(TK_Listc(Ghi_Chu_ID).B_Name) Then
                                        Co_Ghi_Chu = True
                                        Ghi_Chua_ID = Ghi_Chu_ID
                                        Exit For
                                    End If
                                Next

                                ' A repeated label adds Int(H / SYS_DESIGN_Stirrup_A_Sub) + 1 more
                                ' pieces; a 3300 story at a sub-spacing of 200 adds 17.
                                If Co_Ghi_Chu Then
                                    'Cong don len
                                    TK_Listc(Ghi_Chua_ID).E_SL = Convert.ToInt32(TK_Listc(Ghi_Chua_ID).E_SL + Int(Data_Story_List(i2).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1)
                                Else
                                    'xac dinh vi tri du kien truoc khi ve
                                    Dim Vi_Tri_Du_Kien As Integer = Start_Index_of_Stirrup_Table + Thep_Dai.A_Label
                                    ' Rows go to fixed slots rather than the next free one.
                                    ' TK_Numc is raised to cover the slot, and a skipped label
                                    ' leaves its slot unwritten.
                                    If TK_Numc < Vi_Tri_Du_Kien Then TK_Numc = Vi_Tri_Du_Kien

                                    'Tao Ghi Chu Moi
                                    With TK_Listc(Vi_Tri_Du_Kien)
                                        .A_Symbol = 2
                                        .B_Name = Thep_Dai.A_Label
                                        .D_Fi = Column_Properties.D_Stirrup.E_Sub_Fi
                                        .E_SL = Convert.ToInt32(Int(Data_Story_List(i2).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1)
                                        .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                                        Select Case Thep_Dai.B_Type
                                            Case 1
                                                .C_Type = 13
                                                Dim kc As Decimal
                                                Dim Bm As Decimal
                                                ' kc is the bar pitch across X: Cx 500 with 5 bars
                                                ' gives (500 - 80) / 4 = 105. A tie spanning bars 2
                                                ' to 4 measures 210 before Round_10c.
                                                kc = (Column_Properties.B_Section.A_Cx - 80) / (Column_Properties.C_Bar.E_nCx - 1)
                                                Bm = Round_10c(kc * (Thep_Dai.D_Bar_ID_2 - Thep_Dai.C_Bar_ID_1))
                                                .F_L1 = Convert.ToInt32(Bm)
                                                .G_L2 = Convert.ToInt32(Column_Properties.B_Section.B_Cy - 50)
                                            Case 2
                                                ' A type 2 tie is written as shape 3 with only the
                                                ' L2 length of Cy - 50.
                                                .C_Type = 3
                                                .G_L2 = Convert.ToInt32(Column_Properties.B_Section.B_Cy - 50)
                                        End Select

                                    End With
                                End If
                            Next
                        End With


                        'Cac That De Y
                        With Column_Properties.D_Stirrup
                            ' Mirrors the X pass with axes swapped: the pitch comes from Cy and
                            ' F_nCy, and the tie length from Cx.
                            For ns = 1 To .H_Sub_Ny
                                Co_Ghi_Chu = False
                                Ghi_Chua_ID = 0
                                Dim Thep_Dai As STIRRUP_INFO = Data_Column_Stirrup_Y_List(i1, GStory_ID, ns)
                                'Kiem tra xem ghi chu do da co hay khong??
                                For Ghi_Chu_ID = Start_Index_of_Stirrup_Table + 1 To TK_Numc
                                    If Thep_Dai.A_Label = Val(TK_Listc(Ghi_Chu_ID).B_Name) Then
                                        Co_Ghi_Chu = True
                                        Ghi_Chua_ID = Ghi_Chu_ID
                                        Exit For
                                    End If
                                Next

                                If Co_Ghi_Chu Then
                                    'Cong don len
                                    TK_Listc(Ghi_Chua_ID).E_SL = Convert.ToInt32(TK_Listc(Ghi_Chua_ID).E_SL + Int(Data_Story_List(i2).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1)
                                Else
                                    'xac dinh vi tri du kien truoc khi ve
                                    Dim Vi_Tri_Du_Kien As Integer = Start_Index_of_Stirrup_Table + Thep_Dai.A_Label
                                    If TK_Numc < Vi_Tri_Du_Kien Then TK_Numc = Vi_Tri_Du_Kien

                                    'Tao Ghi Chu Moi
                                    With TK_Listc(Vi_Tri_Du_Kien)
                                        .A_Symbol = 2
                                        .B_Name = Thep_Dai.A_Label
                                        .D_Fi = Column_Properties.D_Stirrup.E_Sub_Fi
                                        .E_SL = Convert.ToInt32(Int(Data_Story_List(i2).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1)
                                        .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                                        Select Case Thep_Dai.B_Type
                                            Case 1
                                                .C_Type = 13
                                                Dim kc As Decimal
                                                Dim Bm As Decimal
                                                kc = (Column_Properties.B_Section.B_Cy - 80) / (Column_Properties.C_Bar.F_nCy - 1)
                                                Bm = Round_10c(kc * (Thep_Dai.D_Bar_ID_2 - Thep_Dai.C_Bar_ID_1))
                                                .F_L1 = Convert.ToInt32(Bm)
                                                .G_L2 = Convert.ToInt32(Column_Properties.B_Section.A_Cx - 50)
                                            Case 2
                                                .C_Type = 3
                                                .G_L2 = Convert.ToInt32(Column_Properties.B_Section.A_Cx - 50)
                                        End Select

                                    End With

                                End If
                            Next
                        End With

                    End If

                Else
                    ' A story that continues the block adds no rows, only its label, so the
                    ' block's quantities come from its first story's height.
                    gtext.Add(Data_Story_List(i2).A_Label.Trim)
                End If

                ' After the last column's ending story, its header gets the collected labels and
                ' the story loop exits.
                If End_Story And (i1 = Data_Column_Num) Then
                    TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name + " (" + Return_Story_Group_Label_by_Array(gtext) + ")"
                    Exit For
                End If
            Next
        Next

    End Sub

End Module
End Namespace
