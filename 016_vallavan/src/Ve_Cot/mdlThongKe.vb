' Builds the column reinforcement schedule in TK_Listc. For every column, stories are walked
' bottom to top and grouped into runs: consecutive stories that share a story group, have the
' column present and have equal heights. Each run writes one block of rows: a column header, the
' main longitudinal bars, optional secondary bars, the main stirrup and the sub-stirrups. TK_Numc
' is the shared cursor into that table and every added row advances it, so rows must be written in
' the order shown. A run's story labels collect in Story_Group_List and are appended to the run's
' header when the next run opens. The two procedures differ only in the longitudinal bar rows
' ("1", "1*" and "1A").
Namespace Ve_Cot
	Module mdlThongKe
		''' <summary>
		''' Starts from a cleared table and picks the longitudinal bar formulas by the splice type
		''' SYS_KieuNoiCot. Types 1 and 2 split the bars at a run end into rows "1" and "1*"; types
		''' 3 and 4 keep one row.
		''' </summary>
		Public Sub Column_Thong_Ke_Collected()

			Thong_ke_thep_cot.Thong_Ke_Clear()
			' A stored value under 10, zero included, is replaced by 100 (and aGiuaCot by 200),
			' which keeps the CombineBoth stirrup count below from dividing by zero.
			Dim aDauCot As Integer = Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing)
			If aDauCot < 10 Then aDauCot = 100
			Dim aGiuaCot As Integer = Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 200, Nothing)
			If aGiuaCot < 10 Then aGiuaCot = 200
			' The list is not reset between columns, because the labels of a column's last run are
			' only written when the following run opens, possibly in the next column.
			Dim Story_Group_List As New ArrayList


			Dim j As Integer
			For c As Integer = 1 To Data_Column_Num

				j = 1
				Do While j <= Data_Story_Num
					' Column properties and stirrup lists are indexed by (column, story group),
					' not by story, so i is the key for every lookup in this iteration.
					Dim i As Integer = Return_Story_Group_ID_by_Story_ID(j)

					' A story whose group lacks this column adds no rows and leaves the label list
					' untouched; the walk simply moves on.
					If Not (Data_Column_Properties_List(c, i).A_Exist) Then

					Else
						' DAU means a new run opens at this story. CUOI means this story ends its
						' run, so bars stop here with a hook instead of continuing into the story
						' above.
						Dim CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM As Boolean = False
						Dim CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM As Boolean = False

						' Group neighbours are read at i - 1 and i + 1, and story height at j - 1,
						' so Data_Column_Properties_List and Data_Story_List need a slot 0. The
						' end check below ends the run only where the next story starts a group without this column.
						If Not (Data_Column_Properties_List(c, i - 1).A_Exist) Then
							CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True
						End If
						If Not (Return_Story_Group_ID_by_Story_ID(j) = Return_Story_Group_ID_by_Story_ID(j - 1)) Then
							CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True
						End If
						' Below the top story, a run also ends under a story of another group that
						' lacks this column. If that group still has the column, the bars continue
						' and are spliced.
						If j = Data_Story_Num Then ' nut cuoi cang
							' la nut tren cung
							' khong co noi cot
							CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM = True
						Else
							' khong phai la nut tren cung
							If Return_Story_Group_ID_by_Story_ID(j + 1) <> i AndAlso Not (Data_Column_Properties_List(c, i + 1).A_Exist) Then CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM = True
						End If

						' FI_NEXT_FLOOR is the column's main bar diameter in the group above, and
						' several lap lengths below are multiples of it. Both next-story values
						' are only read when CUOI is clear, and CUOI is always set at the top
						' story.
						Dim HSUP_THIS_STORY, HSUP_NEXT_STORY, HSUP_PREV_STORY As Decimal
						Dim FI_NEXT_FLOOR As Decimal
						HSUP_PREV_STORY = Data_Story_List(j - 1).B_Height
						HSUP_THIS_STORY = Data_Story_List(j).B_Height
						If j < Data_Story_Num Then
							HSUP_NEXT_STORY = Data_Story_List(j + 1).B_Height
							FI_NEXT_FLOOR = Data_Column_Properties_List(c, Return_Story_Group_ID_by_Story_ID(j + 1)).C_Bar.B_Fi_Main
						End If


						' A run of stories continues only while the story below, this story and
						' the story above have equal heights. Otherwise a new set of rows opens
						' at this story.
						If Not (HSUP_PREV_STORY = HSUP_NEXT_STORY) OrElse HSUP_PREV_STORY <> HSUP_THIS_STORY Then CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True


						' Opening a run first closes the previous one: the joined labels are
						' appended to the last header row found from TK_Numc, then the list
						' restarts with this story.
						If CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM Then

							TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(Story_Group_List) & ")"
							Story_Group_List.Clear()

							Story_Group_List.Add(Data_Story_List(j).A_Label.Trim)
							'v2
							'-- 1. ten cot
							TK_Numc += 1
							' Symbol 01 marks a header row, holding the column label and the
							' number of identical columns it covers.
							With TK_Listc(TK_Numc)
								.A_Symbol = SYS_ID_TK_SYMBOL_01_CKc
								.B_Name = Data_Column_List(c).A_Label.Trim
								.E_SL = Data_Column_List(c).D_Quantity
							End With
							Dim SET_i As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(c, i)

							'--3. thep doc + thep dai
							TK_Numc += 1
							' Row "1" holds the main bars. With a secondary diameter it takes the
							' NS1 share and row "1A" takes NS2; without one it takes the total
							' G_Tong_So_Luong_Thep.
							With TK_Listc(TK_Numc)
								.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
								.B_Name = 1
								.D_Fi = SET_i.C_Bar.B_Fi_Main
								.E_SL = SET_i.C_Bar.NS1(c)


								If Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub = False Then
									.E_SL = SET_i.C_Bar.G_Tong_So_Luong_Thep(c)
								End If
								' Bars that continue upward are straight (type 1). Example for
								' type 3: height 3300, lap factor SYS_Chieu_Dai_Noi_Thep 30 and
								' next diameter 20 give G_L2 = 3300 + 30 × 20 = 3900.
								If Not CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM Then
									.C_Type = 1
									Select Case SYS_KieuNoiCot
										Case 3
											.G_L2 = HSUP_THIS_STORY + SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR
										' Type 4 splices at mid height: half of each story plus
										' the mean of both laps. Heights 3300 and 3000, factor 30,
										' diameters 20 and 22 give 1650 + 1500 + 0.5 × (600 + 660)
										' = 3780.
										Case 4
											.G_L2 = HSUP_THIS_STORY / 2 + HSUP_NEXT_STORY / 2 + 0.5 * (SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR +
													SYS_Chieu_Dai_Noi_Thep * .D_Fi)
										' Type 1 truncates the count with Int and uses the type 3
										' length.
										Case 1
											Dim NS1 As Integer = Int(.E_SL)
											.C_Type = 1
											.B_Name = "1"
											.E_SL = NS1
											.G_L2 = HSUP_THIS_STORY + SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR
										Case 2
											' Type 2 shifts the mid-height splice by half of
											' SYS_L2DoanNoi times this diameter upward and by half
											' of it times the next diameter downward, adding one
											' lap on this diameter.
											Dim NS1 As Integer = Int(.E_SL)
											.C_Type = 1
											.B_Name = "1"
											.E_SL = NS1
											.G_L2 = HSUP_THIS_STORY / 2 + 0.5 * SYS_L2DoanNoi * .D_Fi + SYS_Chieu_Dai_Noi_Thep * .D_Fi + HSUP_NEXT_STORY / 2 - 0.5 * SYS_L2DoanNoi * FI_NEXT_FLOOR
									End Select
								Else
									' At a run end, types 1 and 2 split the bars into two hooked
									' rows (type 5, F_L1 ten diameters) with different lengths, so
									' the bar tops are staggered. For example, 9 bars give NS1 =
									' Int(4.5) = 4 in row "1" and NS2 = 5 in row "1*".
									If ((SYS_KieuNoiCot = 1) Or (SYS_KieuNoiCot = 2)) Then

										.B_Name = "1"
										Dim NS1 As Integer = Int(.E_SL / 2)
										Dim NS2 As Integer = .E_SL - NS1
										.C_Type = 5
										.F_L1 = .D_Fi * 10
										.E_SL = NS1
										If (SYS_KieuNoiCot = 2) Then
											.G_L2 = HSUP_THIS_STORY / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi + SYS_L2DoanNoi * .D_Fi * 0.5 - bv_thep()
										Else
											.G_L2 = HSUP_THIS_STORY - bv_thep()
										End If


										' The inner With hides the outer row, so the diameter is
										' read from SET_i again rather than from the row above.
										TK_Numc += 1
										With TK_Listc(TK_Numc)
											.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
											.B_Name = "1*"
											.C_Type = 5
											.D_Fi = SET_i.C_Bar.B_Fi_Main
											.F_L1 = .D_Fi * 10
											.E_SL = NS2

											If (SYS_KieuNoiCot = 2) Then
												.G_L2 = HSUP_THIS_STORY / 2 - (SYS_L2DoanNoi * .D_Fi * 0.5) - bv_thep()
											Else
												' Under type 1, row "1*" is shorter than row "1" by
												' (lap + SYS_L2DoanNoi) diameters.
												.G_L2 = HSUP_THIS_STORY - (SYS_Chieu_Dai_Noi_Thep + SYS_L2DoanNoi) * .D_Fi - bv_thep()
											End If
										End With


									Else ' NOI IN LAP
										' Types 3 and 4 keep one hooked row: type 3 runs the full
										' story less cover, and type 4 stops at mid height plus
										' half a lap.
										.C_Type = 5
										.F_L1 = .D_Fi * 10
										Select Case SYS_KieuNoiCot
											Case 3
												.G_L2 = HSUP_THIS_STORY - bv_thep()
											Case 4
												.G_L2 = HSUP_THIS_STORY / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi / 2 - bv_thep()
										End Select

									End If
								End If

								'--3. thep doc + thep dai
								If Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub Then
									' Row "1A" appears only when the group uses a second diameter.
									' Its count is NS2, and its splice place follows
									' SYS_Vi_Tri_Noi_Thep, not SYS_KieuNoiCot.
									TK_Numc += 1
									With TK_Listc(TK_Numc)
										.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
										.B_Name = "1A"
										If SET_i.C_Bar.D_Fi_Use_Sub Then
											.D_Fi = SET_i.C_Bar.C_Fi_Sub
										Else
											.D_Fi = SET_i.C_Bar.B_Fi_Main
										End If
										.E_SL = SET_i.C_Bar.NS2(c)

										If Not CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM Then
											.C_Type = 1
											If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
												' This is the type 4 formula, with the secondary
												' diameter standing in for this story's bars.
												.G_L2 = HSUP_THIS_STORY / 2 + HSUP_NEXT_STORY / 2 + 0.5 * (SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR + SYS_Chieu_Dai_Noi_Thep * .D_Fi)
											Else
												.G_L2 = HSUP_THIS_STORY + SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR
											End If
										Else
											.C_Type = 5
											.F_L1 = .D_Fi * 10
											If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
												.G_L2 = HSUP_THIS_STORY / 2 - (SYS_L2DoanNoi * .D_Fi * 0.5) - bv_thep()
											Else
												.G_L2 = HSUP_THIS_STORY - bv_thep()
											End If
										End If
									End With
								End If


								' Row "2" is the main stirrup: type 13 for rectangular sections,
								' 15 for round ones.
								TK_Numc += 1
								With TK_Listc(TK_Numc)
									.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
									.B_Name = 2
									.C_Type = If(Data_Column_List(c).F_Rectangle, 13, 15)
									.D_Fi = SET_i.D_Stirrup.A_Fi_Main
									' The count follows the elevation mode. NhaDan skips 100 and
									' spaces at 150: height 3300 gives Int(3200 / 150) + 1 = 22.
									If SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan Then
										.E_SL = Int((HSUP_THIS_STORY - 100) / 150) + 1
									Else
										If SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth Then
											' GetL1(c, j) is counted twice at aDauCot spacing and
											' GetL2(c, j) once at aGiuaCot. For example, 800 and
											' 1700 with 100 and 200 give 16 + 8.5 = 24.5, with no
											' Int in this expression.
											.E_SL = 2 * GetL1(c, j) / aDauCot + GetL2(c, j) / aGiuaCot
										Else
											' Any other mode spaces at 133: height 3300 gives
											' Int(24.8) + 1 = 25.
											.E_SL = Int(HSUP_THIS_STORY / 133) + 1
										End If
									End If


									' Rectangular ties take both section sides less twice
									' bv_thep(); round ties take a single diameter P_D.
									If Data_Column_List(c).F_Rectangle Then
										'---- khung vuong
										.F_L1 = SET_i.B_Section.B_Cy - 2 * bv_thep()
										.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
										.M_M = Get_Mc(.D_Fi)
									Else
										'---- khung tron
										.P_D = SET_i.B_Section.A_Cx - 2 * bv_thep() ' chua tinh chieu + dai noi
										.M_M = Get_Mc(.D_Fi)
									End If
								End With
								If Data_Column_List(c).F_Rectangle Then
									' The offset skips row "1A" when present. With a header at 10
									' and no secondary bars (11 "1", 12 "2"), label 3 lands on row
									' 13; with them (11 "1", 12 "1A", 13 "2") it lands on row 14.
									Dim Index_Start_Stirrup As Integer = (Return_TK_Last_CK_ID_from_TK_ID(TK_Numc) + If(Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub = True, 1, 0))
									Dim Stirrup_X_Nums As Integer = SET_i.D_Stirrup.G_Sub_Nx
									For s As Integer = 1 To Stirrup_X_Nums
										Dim New_Label As Boolean = False
										Dim Index_Stirrup_X As Integer = 0
										Dim Stirrup_X_j As STIRRUP_INFO = Data_Column_Stirrup_X_List(c, i, s)
										' Val reads the row names, so "1", "1A" and "1*" count as
										' 1 and "2" as 2. A label already present from index
										' Index_Start_Stirrup + 1 to TK_Numc has its count
										' increased instead of getting a new row.
										For h As Integer = Index_Start_Stirrup + 1 To TK_Numc
											If Stirrup_X_j.A_Label = Val(TK_Listc(h).B_Name) Then
												New_Label = True
												Index_Stirrup_X = h
												Exit For
											End If
										Next

										If New_Label Then
											' Each placement adds Int(height /
											' SYS_DESIGN_Stirrup_A_Sub) + 1 ties; 3300 at 200 adds
											' 17.
											TK_Listc(Index_Stirrup_X).E_SL = CDec(TK_Listc(Index_Stirrup_X).E_SL) + Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
										Else
											' A new label goes to its offset row, and TK_Numc is
											' raised to it when beyond, so later rows follow it.
											Dim i_tk As Integer = Index_Start_Stirrup + Stirrup_X_j.A_Label
											If TK_Numc < i_tk Then
												TK_Numc = i_tk
											End If
											With TK_Listc(i_tk)
												.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc

												.B_Name = Stirrup_X_j.A_Label
												.D_Fi = SET_i.D_Stirrup.E_Sub_Fi
												.E_SL = Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
												.M_M = Get_Mc(.D_Fi)
												Select Case Stirrup_X_j.B_Type
													Case 1 ' khung
														.C_Type = 13
														' (A_Cx - 80) / (E_nCx - 1) is the spacing of E_nCx
														' bars across the side less 80, multiplied by the
														' spacings between the two bar IDs. Cx 400 with 5
														' bars gives 320 / 4 = 80; bars 2 to 4 give 160
														' before Round_10c.
														Dim L1_NHO_KHUNG As Decimal = (SET_i.B_Section.A_Cx - 80) / (SET_i.C_Bar.E_nCx - 1)
														Dim L1_LON_KHUNG As Decimal = Round_10c(L1_NHO_KHUNG * (Stirrup_X_j.D_Bar_ID_2 - Stirrup_X_j.C_Bar_ID_1))
														.F_L1 = L1_LON_KHUNG
														.G_L2 = SET_i.B_Section.B_Cy - 2 * bv_thep()
													' An N-shaped tie gets only G_L2, with no F_L1.
													Case 2 ' chu N
														.C_Type = 3
														.G_L2 = SET_i.B_Section.B_Cy - 2 * bv_thep()
												End Select
											End With
										End If
									Next

									Dim Stirrup_Y_Nums As Integer = SET_i.D_Stirrup.H_Sub_Ny
									' The Y ties mirror the X loop with Cy, F_nCy and A_Cx,
									' searching the same rows, so an X tie and a Y tie with equal
									' labels share one row.
									For s As Integer = 1 To Stirrup_Y_Nums
										Dim New_Label As Boolean = False
										Dim Index_Stirrup_Y As Integer = 0
										Dim Stirrup_Y_j As STIRRUP_INFO = Data_Column_Stirrup_Y_List(c, i, s)
										For h As Integer = Index_Start_Stirrup + 1 To TK_Numc
											If Stirrup_Y_j.A_Label = Val(TK_Listc(h).B_Name) Then
												New_Label = True
												Index_Stirrup_Y = h
												Exit For
											End If
										Next

										If New_Label Then
											TK_Listc(Index_Stirrup_Y).E_SL = CDec(TK_Listc(Index_Stirrup_Y).E_SL) + Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
										Else
											Dim i_tk As Integer = Index_Start_Stirrup + Stirrup_Y_j.A_Label
											If TK_Numc < i_tk Then
												TK_Numc = i_tk
											End If
											With TK_Listc(i_tk)
												.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
												.B_Name = Stirrup_Y_j.A_Label
												.D_Fi = SET_i.D_Stirrup.E_Sub_Fi
												.E_SL = Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
												.M_M = Get_Mc(.D_Fi)
												Select Case Stirrup_Y_j.B_Type
													Case 1 ' khung
														.C_Type = 13
														Dim L1_NHO_KHUNG As Decimal = (SET_i.B_Section.B_Cy - 80) / (SET_i.C_Bar.F_nCy - 1)
														Dim L1_LON_KHUNG As Decimal = Round_10c(L1_NHO_KHUNG * (Stirrup_Y_j.D_Bar_ID_2 - Stirrup_Y_j.C_Bar_ID_1))
														.F_L1 = L1_LON_KHUNG

														.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
													Case 2 ' chu N
														.C_Type = 3
														.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
												End Select
											End With
										End If
									Next
								Else
									' KHUNG TRON
								End If
							End With
						Else
							' A continuing story only adds its label; the run's rows keep the
							' values of its first story.
							Story_Group_List.Add(Data_Story_List(j).A_Label.Trim)
						End If

						' No later run exists to label the last column's current run, so its label
						' is appended here and the story walk ends.
						If CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM And (c = Data_Column_Num) Then
							TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(Story_Group_List) & ")"
							Exit Do
						End If

					End If
					j = j + 1
				Loop
			Next

		End Sub

		''' <summary>
		''' Follows the same walk, run rules and rows as Column_Thong_Ke_Collected, except that
		''' SYS_Vi_Tri_Noi_Thep also selects the row "1" lengths, there is no "1*" split, and hooked
		''' ends deduct a fixed 30 instead of bv_thep().
		''' </summary>
		Public Sub Column_Thong_Ke_Collected1()

			Thong_ke_thep_cot.Thong_Ke_Clear()
			Dim aDauCot As Integer = Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing)
			If aDauCot < 10 Then aDauCot = 100
			Dim aGiuaCot As Integer = Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 200, Nothing)
			If aGiuaCot < 10 Then aGiuaCot = 200
			Dim Story_Group_List As New ArrayList


			Dim j As Integer
			For c As Integer = 1 To Data_Column_Num

				j = 1
				Do While j <= Data_Story_Num
					Dim i As Integer = Return_Story_Group_ID_by_Story_ID(j)

					If Not (Data_Column_Properties_List(c, i).A_Exist) Then

					Else
						Dim CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM As Boolean = False
						Dim CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM As Boolean = False

						' The run start and run end rules here match the first procedure.
						If Not (Data_Column_Properties_List(c, i - 1).A_Exist) Then
							CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True
						End If
						If Not (Return_Story_Group_ID_by_Story_ID(j) = Return_Story_Group_ID_by_Story_ID(j - 1)) Then
							CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True
						End If
						If j = Data_Story_Num Then ' nut cuoi cang
							' la nut tren cung
							' khong co noi cot
							CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM = True
						Else
							' khong phai la nut tren cung
							If Return_Story_Group_ID_by_Story_ID(j + 1) <> i AndAlso Not (Data_Column_Properties_List(c, i + 1).A_Exist) Then CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM = True
						End If

						Dim HSUP_THIS_STORY, HSUP_NEXT_STORY, HSUP_PREV_STORY As Decimal
						Dim FI_NEXT_FLOOR As Decimal
						HSUP_PREV_STORY = Data_Story_List(j - 1).B_Height
						HSUP_THIS_STORY = Data_Story_List(j).B_Height
						If j < Data_Story_Num Then
							HSUP_NEXT_STORY = Data_Story_List(j + 1).B_Height
							FI_NEXT_FLOOR = Data_Column_Properties_List(c, Return_Story_Group_ID_by_Story_ID(j + 1)).C_Bar.B_Fi_Main
						End If


						If Not (HSUP_PREV_STORY = HSUP_NEXT_STORY) OrElse HSUP_PREV_STORY <> HSUP_THIS_STORY Then CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM = True


						' The previous run's labels are closed here exactly as in the first
						' procedure.
						If CO_THEM_MOI_NUT_TOI_DAU_CA_NHOM Then

							TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(Story_Group_List) & ")"
							Story_Group_List.Clear()

							Story_Group_List.Add(Data_Story_List(j).A_Label.Trim)
							'v2
							'-- 1. ten cot
							TK_Numc += 1
							With TK_Listc(TK_Numc)
								.A_Symbol = SYS_ID_TK_SYMBOL_01_CKc
								.B_Name = Data_Column_List(c).A_Label.Trim
								.E_SL = Data_Column_List(c).D_Quantity
							End With
							Dim SET_i As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(c, i)

							'--3. thep doc + thep dai
							TK_Numc += 1
							With TK_Listc(TK_Numc)
								.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
								.B_Name = 1
								.D_Fi = SET_i.C_Bar.B_Fi_Main
								.E_SL = SET_i.C_Bar.NS1(c)


								If Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub = False Then
									.E_SL = SET_i.C_Bar.G_Tong_So_Luong_Thep(c)
								End If
								' For a mid-column splice, bars take half of each story plus one
								' lap on their own diameter: 3300 and 3000, factor 30, diameter 20
								' give 1650 + 1500 + 600 = 3750. Otherwise they take the height
								' plus a lap on the next diameter.
								If Not CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM Then
									.C_Type = 1
									If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
										.G_L2 = HSUP_THIS_STORY / 2 + HSUP_NEXT_STORY / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi
									Else
										.G_L2 = HSUP_THIS_STORY + SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR
									End If
								Else
									' NOI IN LAP
									.C_Type = 5
									.F_L1 = .D_Fi * 10
									' At a run end with a mid-column splice, 3300, factor 30 and
									' diameter 20 give 1650 + 35 × 20 − 30 = 2320; otherwise the
									' bar is the height less 30.
									If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
										.G_L2 = HSUP_THIS_STORY / 2 + (SYS_Chieu_Dai_Noi_Thep + 5) * .D_Fi - 30
									Else
										.G_L2 = HSUP_THIS_STORY - 30
									End If

								End If

								'--3. thep doc + thep dai
								If Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub Then
									TK_Numc += 1
									With TK_Listc(TK_Numc)
										.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
										.B_Name = "1A"
										If SET_i.C_Bar.D_Fi_Use_Sub Then
											.D_Fi = SET_i.C_Bar.C_Fi_Sub
										Else
											.D_Fi = SET_i.C_Bar.B_Fi_Main
										End If
										.E_SL = SET_i.C_Bar.NS2(c)

										If Not CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM Then
											.C_Type = 1
											If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
												.G_L2 = HSUP_THIS_STORY / 2 + HSUP_NEXT_STORY / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi
											Else
												.G_L2 = HSUP_THIS_STORY + SYS_Chieu_Dai_Noi_Thep * FI_NEXT_FLOOR
											End If
										Else
											.C_Type = 5
											.F_L1 = .D_Fi * 10
											' The secondary bars end below the main bars, so the
											' splices are staggered. At floor level, 3300 with
											' factor 30 and diameter 20 gives 3300 − 40 × 20 − 30
											' = 2470.
											If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
												.G_L2 = HSUP_THIS_STORY / 2 - 5 * .D_Fi - 30
											Else
												.G_L2 = HSUP_THIS_STORY - (SYS_Chieu_Dai_Noi_Thep + 10) * .D_Fi - 30
											End If
										End If
									End With
								End If


								' The stirrup and sub-stirrup rows from here on match the first
								' procedure line for line.
								TK_Numc += 1
								With TK_Listc(TK_Numc)
									.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
									.B_Name = 2
									.C_Type = If(Data_Column_List(c).F_Rectangle, 13, 15)
									.D_Fi = SET_i.D_Stirrup.A_Fi_Main
									If SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan Then
										.E_SL = Int((HSUP_THIS_STORY - 100) / 150) + 1
									Else
										If SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth Then
											.E_SL = 2 * GetL1(c, j) / aDauCot + GetL2(c, j) / aGiuaCot
										Else
											.E_SL = Int(HSUP_THIS_STORY / 133) + 1
										End If
									End If


									If Data_Column_List(c).F_Rectangle Then
										'---- khung vuong
										.F_L1 = SET_i.B_Section.B_Cy - 2 * bv_thep()
										.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
										.M_M = Get_Mc(.D_Fi)
									Else
										'---- khung tron
										.P_D = SET_i.B_Section.A_Cx - 2 * bv_thep() ' chua tinh chieu + dai noi
										.M_M = Get_Mc(.D_Fi)
									End If
								End With
								If Data_Column_List(c).F_Rectangle Then
									Dim Index_Start_Stirrup As Integer = (Return_TK_Last_CK_ID_from_TK_ID(TK_Numc) + If(Data_Column_Properties_List(c, i).C_Bar.D_Fi_Use_Sub = True, 1, 0))
									Dim Stirrup_X_Nums As Integer = SET_i.D_Stirrup.G_Sub_Nx
									For s As Integer = 1 To Stirrup_X_Nums
										Dim New_Label As Boolean = False
										Dim Index_Stirrup_X As Integer = 0
										Dim Stirrup_X_j As STIRRUP_INFO = Data_Column_Stirrup_X_List(c, i, s)
										For h As Integer = Index_Start_Stirrup + 1 To TK_Numc
											If Stirrup_X_j.A_Label = Val(TK_Listc(h).B_Name) Then
												New_Label = True
												Index_Stirrup_X = h
												Exit For
											End If
										Next

										If New_Label Then
											TK_Listc(Index_Stirrup_X).E_SL = CDec(TK_Listc(Index_Stirrup_X).E_SL) + Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
										Else
											Dim i_tk As Integer = Index_Start_Stirrup + Stirrup_X_j.A_Label
											If TK_Numc < i_tk Then
												TK_Numc = i_tk
											End If
											With TK_Listc(i_tk)
												.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc

												.B_Name = Stirrup_X_j.A_Label
												.D_Fi = SET_i.D_Stirrup.E_Sub_Fi
												.E_SL = Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
												.M_M = Get_Mc(.D_Fi)
												Select Case Stirrup_X_j.B_Type
													Case 1 ' khung
														.C_Type = 13
														Dim L1_NHO_KHUNG As Decimal = (SET_i.B_Section.A_Cx - 80) / (SET_i.C_Bar.E_nCx - 1)
														Dim L1_LON_KHUNG As Decimal = Round_10c(L1_NHO_KHUNG * (Stirrup_X_j.D_Bar_ID_2 - Stirrup_X_j.C_Bar_ID_1))
														.F_L1 = L1_LON_KHUNG
														.G_L2 = SET_i.B_Section.B_Cy - 2 * bv_thep()
													Case 2 ' chu N
														.C_Type = 3
														.G_L2 = SET_i.B_Section.B_Cy - 2 * bv_thep()
												End Select
											End With
										End If
									Next

									Dim Stirrup_Y_Nums As Integer = SET_i.D_Stirrup.H_Sub_Ny
									For s As Integer = 1 To Stirrup_Y_Nums
										Dim New_Label As Boolean = False
										Dim Index_Stirrup_Y As Integer = 0
										Dim Stirrup_Y_j As STIRRUP_INFO = Data_Column_Stirrup_Y_List(c, i, s)
										For h As Integer = Index_Start_Stirrup + 1 To TK_Numc
											If Stirrup_Y_j.A_Label = Val(TK_Listc(h).B_Name) Then
												New_Label = True
												Index_Stirrup_Y = h
												Exit For
											End If
										Next

										If New_Label Then
											TK_Listc(Index_Stirrup_Y).E_SL = CDec(TK_Listc(Index_Stirrup_Y).E_SL) + Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
										Else
											Dim i_tk As Integer = Index_Start_Stirrup + Stirrup_Y_j.A_Label
											If TK_Numc < i_tk Then
												TK_Numc = i_tk
											End If
											With TK_Listc(i_tk)
												.A_Symbol = SYS_ID_TK_SYMBOL_02_TKc
												.B_Name = Stirrup_Y_j.A_Label
												.D_Fi = SET_i.D_Stirrup.E_Sub_Fi
												.E_SL = Int(Data_Story_List(j).B_Height / SYS_DESIGN_Stirrup_A_Sub) + 1
												.M_M = Get_Mc(.D_Fi)
												Select Case Stirrup_Y_j.B_Type
													Case 1 ' khung
														.C_Type = 13
														Dim L1_NHO_KHUNG As Decimal = (SET_i.B_Section.B_Cy - 80) / (SET_i.C_Bar.F_nCy - 1)
														Dim L1_LON_KHUNG As Decimal = Round_10c(L1_NHO_KHUNG * (Stirrup_Y_j.D_Bar_ID_2 - Stirrup_Y_j.C_Bar_ID_1))
														.F_L1 = L1_LON_KHUNG

														.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
													Case 2 ' chu N
														.C_Type = 3
														.G_L2 = SET_i.B_Section.A_Cx - 2 * bv_thep()
												End Select
											End With
										End If
									Next
								Else
									' KHUNG TRON
								End If
							End With
						Else
							Story_Group_List.Add(Data_Story_List(j).A_Label.Trim)
						End If

						' As in the first procedure, the last column's final run is labelled here
						' and the walk stops.
						If CO_THEM_MOI_NUT_TOI_CUOI_CA_NHOM And (c = Data_Column_Num) Then
							TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name = TK_Listc(Return_TK_Last_CK_ID_from_TK_ID(TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(Story_Group_List) & ")"
							Exit Do
						End If

					End If
					j = j + 1
				Loop
			Next

		End Sub

	End Module
End Namespace
