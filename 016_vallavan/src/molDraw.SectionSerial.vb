' Builds the reinforcement description of the beam cross-section at position X and records it in
' the shared Section_List, returning its index through Sec_ID. The span holding X comes from
' Get_Span_ID_by_X, and that index selects the section, slab, capacity and stirrup data. The
' module-level bar lists are scanned one by one, 1-based, for bars whose shape runs past X. The
' result is then compared with every stored section. On a match its labels and spacing are merged
' into that entry; otherwise it is appended and Section_Num grows by one, so the bar lists, counts
' and Section_List must already be filled before the call.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw
	'========================================Moi Them
	Public Sub Get_Section_Serial(ByVal X As Decimal, ByRef Sec_ID As Integer)
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim S_ID As Integer 'ID cua Span
		Dim Section_Serial As molSYS_TYPE.Section_Serial_Info
		Dim Existed As Boolean
		' S_ID indexes Span_List, Stirrup_List, XR_Node and X_ClearSpan below, so all of those
		' must cover the span that this lookup returns for X.
		S_ID = Get_Span_ID_by_X(X)
		'----------------------------------Get Section Serial
		Section_Serial = New molSYS_TYPE.Section_Serial_Info
		' Each label list gets a fresh ArrayList before the scans add to it. The merge step later
		' reads item 0 of these lists, and when a new section is stored these same lists become
		' the stored ones.
		Section_Serial.C_Bar.A_Top.A_IBar.A_Label = New ArrayList
		Section_Serial.C_Bar.A_Top.B_MBar.A_Label = New ArrayList
		Section_Serial.C_Bar.A_Top.C_KBar.A_Label = New ArrayList
		Section_Serial.C_Bar.A_Top.D_K3Bar.A_Label = New ArrayList
		Section_Serial.C_Bar.A_Top.E_TBar.A_Label = New ArrayList

		Section_Serial.C_Bar.B_Bottom.A_IBar.A_Label = New ArrayList
		Section_Serial.C_Bar.B_Bottom.B_MBar.A_Label = New ArrayList
		Section_Serial.C_Bar.B_Bottom.C_KBar.A_Label = New ArrayList
		Section_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label = New ArrayList
		Section_Serial.C_Bar.B_Bottom.E_TBar.A_Label = New ArrayList

		Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1 = New ArrayList
		Section_Serial.D_Stirrup.C_Add_Stirrup.C_A1 = New ArrayList
		Section_Serial.E_Bar_Typical_Mid.A_Bar_Label = New ArrayList
		Section_Serial.E_Bar_Typical_Mid.B_Stirrup_Label = New ArrayList

		' The capacity ID is copied but not used in the matching test below, so merged sections
		' keep the ID of whichever point created them.
		Section_Serial.G_BarCapacity_ID = Span_List(S_ID).E_BarCapacity_ID

		' Section size and slab flanges come from the span, not from X, so every point in one span
		' matches on these fields.
		Section_Serial.A_Section = Span_List(S_ID).B_Section
		Section_Serial.B_Slab = Span_List(S_ID).C_Slab
		'2 =========================================Bar
		'----------------------------------------------BOTTOM
		'--------------------------------------Bottom Main Bar
		Dim Bar_Main_Bottom As molSYS_TYPE.Bar_Main_Info
		' Both bounds are strict and the loop exits on the first hit, so each group holds at most
		' one label. For a bar with B_X1 = 0 and C_X2 = 3000, X = 3000 is not inside it. Where two
		' bars overlap at X, the lower list index wins.
		For i = 1 To Bar_Main_Bottom_Num
			Bar_Main_Bottom = Bar_Main_Bottom_List(i)
			If Bar_Main_Bottom.F_Shape.B_X1 < X And Bar_Main_Bottom.F_Shape.C_X2 > X Then
				Section_Serial.C_Bar.B_Bottom.A_IBar.A_Label.Add(Bar_Main_Bottom.A_Label)
				Section_Serial.C_Bar.B_Bottom.A_IBar.B_Fi = Bar_Main_Bottom.B_Fi
				Section_Serial.C_Bar.B_Bottom.A_IBar.C_Quantity = Bar_Main_Bottom.C_Quantity
				Exit For
			End If
		Next i

		'--------------------------------------Bottom Add bar - middle
		Dim Bar_Add_Bottom As molSYS_TYPE.Bar_Add_Info
		' The same added-bar list is scanned three times, once per D_Loc code (1 middle, 2 left, 3
		' right, as the headers say). Each scan fills its own group, so one bar can only land in
		' the group matching its code.
		For i = 1 To Bar_Add_Bottom_Num
			Bar_Add_Bottom = Bar_Add_Bottom_List(i)
			If Bar_Add_Bottom.I_Shape.B_X1 < X And Bar_Add_Bottom.I_Shape.C_X2 > X And Bar_Add_Bottom.D_Loc = 1 Then
				Section_Serial.C_Bar.B_Bottom.B_MBar.A_Label.Add(Bar_Add_Bottom.A_Label)
				Section_Serial.C_Bar.B_Bottom.B_MBar.B_Fi = Bar_Add_Bottom.B_Fi
				Section_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity = Bar_Add_Bottom.C_Quantity
				Exit For
			End If
		Next i

		'--------------------------------------Bottom Add bar - left
		For i = 1 To Bar_Add_Bottom_Num
			Bar_Add_Bottom = Bar_Add_Bottom_List(i)
			If Bar_Add_Bottom.I_Shape.B_X1 < X And Bar_Add_Bottom.I_Shape.C_X2 > X And Bar_Add_Bottom.D_Loc = 2 Then
				Section_Serial.C_Bar.B_Bottom.C_KBar.A_Label.Add(Bar_Add_Bottom.A_Label)
				Section_Serial.C_Bar.B_Bottom.C_KBar.B_Fi = Bar_Add_Bottom.B_Fi
				Section_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity = Bar_Add_Bottom.C_Quantity
				Exit For
			End If
		Next i

		'--------------------------------------Bottom Add bar - Right
		For i = 1 To Bar_Add_Bottom_Num
			Bar_Add_Bottom = Bar_Add_Bottom_List(i)
			If Bar_Add_Bottom.I_Shape.B_X1 < X And Bar_Add_Bottom.I_Shape.C_X2 > X And Bar_Add_Bottom.D_Loc = 3 Then
				Section_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label.Add(Bar_Add_Bottom.A_Label)
				Section_Serial.C_Bar.B_Bottom.D_K3Bar.B_Fi = Bar_Add_Bottom.B_Fi
				Section_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity = Bar_Add_Bottom.C_Quantity
				Exit For
			End If
		Next i

		'-----------------------------------------------TOP
		'--------------------------------------Top Main Bar
		Dim Bar_Main_Top As molSYS_TYPE.Bar_Main_Info
		' The top main bars follow the same first-hit, strict-interval rule as the bottom ones.
		For i = 1 To Bar_Main_Top_Num
			Bar_Main_Top = Bar_Main_Top_List(i)
			If Bar_Main_Top.F_Shape.B_X1 < X And Bar_Main_Top.F_Shape.C_X2 > X Then
				Section_Serial.C_Bar.A_Top.A_IBar.A_Label.Add(Bar_Main_Top.A_Label)
				Section_Serial.C_Bar.A_Top.A_IBar.B_Fi = Bar_Main_Top.B_Fi
				Section_Serial.C_Bar.A_Top.A_IBar.C_Quantity = Bar_Main_Top.C_Quantity
				Exit For
			End If
		Next i

		'--------------------------------------Top Add bar - middle
		Dim Bar_Add_Top As molSYS_TYPE.Bar_Add_Info
		For i = 1 To Bar_Add_Top_Num
			Bar_Add_Top = Bar_Add_Top_List(i)
			If Bar_Add_Top.I_Shape.B_X1 < X And Bar_Add_Top.I_Shape.C_X2 > X And Bar_Add_Top.D_Loc = 1 Then
				Section_Serial.C_Bar.A_Top.B_MBar.A_Label.Add(Bar_Add_Top.A_Label)
				Section_Serial.C_Bar.A_Top.B_MBar.B_Fi = Bar_Add_Top.B_Fi
				Section_Serial.C_Bar.A_Top.B_MBar.C_Quantity = Bar_Add_Top.C_Quantity
				Exit For
			End If
		Next i
		'--------------------------------------Top Add bar - Left
		For i = 1 To Bar_Add_Top_Num
			Bar_Add_Top = Bar_Add_Top_List(i)
			If Bar_Add_Top.I_Shape.B_X1 < X And Bar_Add_Top.I_Shape.C_X2 > X And Bar_Add_Top.D_Loc = 2 Then
				Section_Serial.C_Bar.A_Top.C_KBar.A_Label.Add(Bar_Add_Top.A_Label)
				Section_Serial.C_Bar.A_Top.C_KBar.B_Fi = Bar_Add_Top.B_Fi
				Section_Serial.C_Bar.A_Top.C_KBar.C_Quantity = Bar_Add_Top.C_Quantity
				Exit For
			End If
		Next i

		'--------------------------------------Top Add bar - Right
		For i = 1 To Bar_Add_Top_Num
			Bar_Add_Top = Bar_Add_Top_List(i)
			If Bar_Add_Top.I_Shape.B_X1 < X And Bar_Add_Top.I_Shape.C_X2 > X And Bar_Add_Top.D_Loc = 3 Then
				Section_Serial.C_Bar.A_Top.D_K3Bar.A_Label.Add(Bar_Add_Top.A_Label)
				Section_Serial.C_Bar.A_Top.D_K3Bar.B_Fi = Bar_Add_Top.B_Fi
				Section_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity = Bar_Add_Top.C_Quantity
				Exit For
			End If
		Next i
		'--------------------------------------Top Add bar
		Dim Bar_Typical_Top As molSYS_TYPE.Bar_Typical_Top_Info
		' This loop runs over Span_Num rather than a separate count, so Bar_Typical_Top_List is
		' expected to hold one entry per span. Entries with B_Status false are skipped even when
		' their shape covers X.
		For i = 1 To Span_Num
			Bar_Typical_Top = Bar_Typical_Top_List(i)
			If Bar_Typical_Top.B_Status Then
				If Bar_Typical_Top.E_Shape.B_X1 < X And Bar_Typical_Top.E_Shape.C_X2 > X Then
					Section_Serial.C_Bar.A_Top.E_TBar.A_Label.Add(Bar_Typical_Top.A_Label)
					' The diameter comes from the system setting and the quantity is fixed at 2,
					' not read from the bar entry. Every matched section therefore compares equal
					' on this group whenever a typical top bar is present.
					Section_Serial.C_Bar.A_Top.E_TBar.B_Fi = SYS_Bar_Typical_Top_Fi
					Section_Serial.C_Bar.A_Top.E_TBar.C_Quantity = 2
					Exit For
				End If
			End If
		Next i
		'----------------------------------------------STIRRUP
		Section_Serial.D_Stirrup.A_Type_ID = Stirrup_List(S_ID).F_Type_ID
		Section_Serial.D_Stirrup.C_Add_Stirrup.A_Label = Stirrup_List(S_ID).H_Sub_Label
		Dim X_Middle As Decimal
		Dim X_Quarter As Decimal
		' C_Distr_Type picks the spacing. Type 1 uses D_A1 everywhere. Type 2 uses D_A1 near the
		' supports and E_A2 in the middle half. For any other value the main stirrup label,
		' diameter and spacing list are left unset.
		Select Case Stirrup_List(S_ID).C_Distr_Type
			Case 1
				Section_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(S_ID).A_Label
				Section_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(S_ID).B_Fi
				Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(S_ID).D_A1)
			Case 2
				' X_Middle is the quarter point and X_Quarter the three-quarter point of the clear
				' span, measured from XR_Node(S_ID - 1). With XR_Node = 1000 and X_ClearSpan =
				' 4000 they are 2000 and 4000. X = 1500 then takes D_A1, while X = 3000 takes
				' E_A2.
				X_Middle = XR_Node(S_ID - 1) + X_ClearSpan(S_ID) / 4
				X_Quarter = XR_Node(S_ID - 1) + X_ClearSpan(S_ID) * 3 / 4
				' The test is strict, so a point exactly on either quarter point falls to the Else
				' branch and gets E_A2.
				If X < X_Middle Or X > X_Quarter Then
					Section_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(S_ID).A_Label
					Section_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(S_ID).B_Fi
					Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(S_ID).D_A1)
				Else
					Section_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(S_ID).A_Label
					Section_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(S_ID).B_Fi
					Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(S_ID).E_A2)
				End If
		End Select

		'-----------------------------------------------MID BARS
		Dim Bar_Typical_Mid As molSYS_TYPE.Bar_Typical_Mid_Info
		' Only the first mid-bar entry covering X is used. Its bar label and stirrup label are
		' added together, so both lists always have the same count.
		For i = 1 To Bar_Typical_Mid_Num
			Bar_Typical_Mid = Bar_Typical_Mid_List(i)
			If Bar_Typical_Mid.F_Shape.B_X1 < X And Bar_Typical_Mid.F_Shape.C_X2 > X Then
				Section_Serial.E_Bar_Typical_Mid.A_Bar_Label.Add(Bar_Typical_Mid.A_Bar_Label)
				Section_Serial.E_Bar_Typical_Mid.B_Stirrup_Label.Add(Bar_Typical_Mid.B_Stirrup_Label)
				Section_Serial.E_Bar_Typical_Mid.C_Layer_Quantity = Bar_Typical_Mid.C_Layer_Quantity
				Exit For
			End If
		Next i
		'-----------------------------------------------------KE
		If Section_Serial.C_Bar.A_Top.C_KBar.C_Quantity > 2 Then
			For i = 1 To Span_Num
				If X_Node(i - 1) < X And X_Node(i) > X Then
					Dim CONKE_Span_Serial As molSYS_TYPE.CONKE_Span_Serial_Info
					CONKE_Span_Serial = CONKE_List(i)
					If (CONKE_Span_Serial.A_SNode.A_Top.B_Status) Then Section_Serial.F_CONKE.A_Top = CONKE_Span_Serial.A_SNode.A_Top
					If (CONKE_Span_Serial.B_MNode.A_Top.B_Status) Then Section_Serial.F_CONKE.A_Top = CONKE_Span_Serial.B_MNode.A_Top
					If (CONKE_Span_Serial.C_ENode.A_Top.B_Status) Then Section_Serial.F_CONKE.A_Top = CONKE_Span_Serial.C_ENode.A_Top
					Exit For 'Moi Them
				End If
			Next i
		End If
		' This block is independent of the one above. It fills B_Top2 from the nodes' B_Top2
		' entries when the top right group has more than two bars, with the same last-enabled-wins
		' order.
		If Section_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity > 2 Then
			For i = 1 To Span_Num
				If X_Node(i - 1) < X And X_Node(i) > X Then
					Dim CONKE_Span_Serial As molSYS_TYPE.CONKE_Span_Serial_Info
					CONKE_Span_Serial = CONKE_List(i)
					If (CONKE_Span_Serial.A_SNode.B_Top2.B_Status) Then Section_Serial.F_CONKE.B_Top2 = CONKE_Span_Serial.A_SNode.B_Top2
					If (CONKE_Span_Serial.B_MNode.B_Top2.B_Status) Then Section_Serial.F_CONKE.B_Top2 = CONKE_Span_Serial.B_MNode.B_Top2
					If (CONKE_Span_Serial.C_ENode.B_Top2.B_Status) Then Section_Serial.F_CONKE.B_Top2 = CONKE_Span_Serial.C_ENode.B_Top2
					Exit For 'Moi Them
				End If
			Next i
		End If
		' For the bottom left group, C_Bottom is filled the same way.
		If Section_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity > 2 Then
			For i = 1 To Span_Num
				If X_Node(i - 1) < X And X_Node(i) > X Then
					Dim CONKE_Span_Serial As molSYS_TYPE.CONKE_Span_Serial_Info
					CONKE_Span_Serial = CONKE_List(i)
					If (CONKE_Span_Serial.A_SNode.C_Bottom.B_Status) Then Section_Serial.F_CONKE.C_Bottom = CONKE_Span_Serial.A_SNode.C_Bottom
					If (CONKE_Span_Serial.B_MNode.C_Bottom.B_Status) Then Section_Serial.F_CONKE.C_Bottom = CONKE_Span_Serial.B_MNode.C_Bottom
					If (CONKE_Span_Serial.C_ENode.C_Bottom.B_Status) Then Section_Serial.F_CONKE.C_Bottom = CONKE_Span_Serial.C_ENode.C_Bottom
					Exit For 'Moi Them
				End If
			Next i
		End If
		' For the bottom right group, D_Bottom2 is filled the same way. None of the F_CONKE data
		' takes part in the matching below.
		If Section_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity > 2 Then
			For i = 1 To Span_Num
				If X_Node(i - 1) < X And X_Node(i) > X Then
					Dim CONKE_Span_Serial As molSYS_TYPE.CONKE_Span_Serial_Info
					CONKE_Span_Serial = CONKE_List(i)
					If (CONKE_Span_Serial.A_SNode.D_Bottom2.B_Status) Then Section_Serial.F_CONKE.D_Bottom2 = CONKE_Span_Serial.A_SNode.D_Bottom2
					If (CONKE_Span_Serial.B_MNode.D_Bottom2.B_Status) Then Section_Serial.F_CONKE.D_Bottom2 = CONKE_Span_Serial.B_MNode.D_Bottom2
					If (CONKE_Span_Serial.C_ENode.D_Bottom2.B_Status) Then Section_Serial.F_CONKE.D_Bottom2 = CONKE_Span_Serial.C_ENode.D_Bottom2
					Exit For 'Moi Them
				End If
			Next i
		End If

		'---------------------------------------------3 Add Serial
		'3.a Refresh Section
		Existed = False
		' A stored section is reused when its size, both slab flanges, the diameter and count of
		' each top and bottom bar group, and the stirrup type and diameter all match. Labels,
		' stirrup spacing, mid bars and the KE data are not compared. Two points
		' that differ only in those share one section, and their labels are merged into it.
		For k = 1 To Section_Num
			' Any mismatch jumps to Vi_Tri_1 just before Next k, skipping the merge and trying the
			' next stored section.
			If Section_Serial.A_Section.A_B <> Section_List(k).A_Section.A_B Then GoTo Vi_Tri_1
			If Section_Serial.A_Section.B_H <> Section_List(k).A_Section.B_H Then GoTo Vi_Tri_1
			If Section_Serial.A_Section.C_Dx <> Section_List(k).A_Section.C_Dx Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.A_Left.A_Enable <> Section_List(k).B_Slab.A_Left.A_Enable Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.A_Left.B_Hf <> Section_List(k).B_Slab.A_Left.B_Hf Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.A_Left.C_Cf <> Section_List(k).B_Slab.A_Left.C_Cf Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.B_Right.A_Enable <> Section_List(k).B_Slab.B_Right.A_Enable Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.B_Right.B_Hf <> Section_List(k).B_Slab.B_Right.B_Hf Then GoTo Vi_Tri_1
			If Section_Serial.B_Slab.B_Right.C_Cf <> Section_List(k).B_Slab.B_Right.C_Cf Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.A_IBar.B_Fi <> Section_List(k).C_Bar.A_Top.A_IBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.A_IBar.C_Quantity <> Section_List(k).C_Bar.A_Top.A_IBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.A_Top.B_MBar.B_Fi <> Section_List(k).C_Bar.A_Top.B_MBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.B_MBar.C_Quantity <> Section_List(k).C_Bar.A_Top.B_MBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.A_Top.C_KBar.B_Fi <> Section_List(k).C_Bar.A_Top.C_KBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.C_KBar.C_Quantity <> Section_List(k).C_Bar.A_Top.C_KBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.A_Top.D_K3Bar.B_Fi <> Section_List(k).C_Bar.A_Top.D_K3Bar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity <> Section_List(k).C_Bar.A_Top.D_K3Bar.C_Quantity Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.E_TBar.B_Fi <> Section_List(k).C_Bar.A_Top.E_TBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.A_Top.E_TBar.C_Quantity <> Section_List(k).C_Bar.A_Top.E_TBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.B_Bottom.A_IBar.B_Fi <> Section_List(k).C_Bar.B_Bottom.A_IBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.B_Bottom.A_IBar.C_Quantity <> Section_List(k).C_Bar.B_Bottom.A_IBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.B_Bottom.B_MBar.B_Fi <> Section_List(k).C_Bar.B_Bottom.B_MBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity <> Section_List(k).C_Bar.B_Bottom.B_MBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.B_Bottom.C_KBar.B_Fi <> Section_List(k).C_Bar.B_Bottom.C_KBar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity <> Section_List(k).C_Bar.B_Bottom.C_KBar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.C_Bar.B_Bottom.D_K3Bar.B_Fi <> Section_List(k).C_Bar.B_Bottom.D_K3Bar.B_Fi Then GoTo Vi_Tri_1
			If Section_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity <> Section_List(k).C_Bar.B_Bottom.D_K3Bar.C_Quantity Then GoTo Vi_Tri_1

			If Section_Serial.D_Stirrup.A_Type_ID <> Section_List(k).D_Stirrup.A_Type_ID Then GoTo Vi_Tri_1
			If Section_Serial.D_Stirrup.B_Main_Stirrup.B_Fi <> Section_List(k).D_Stirrup.B_Main_Stirrup.B_Fi Then GoTo Vi_Tri_1

			'1.4 Note in Section Serial List
			Dim Existed_A_label As Boolean
			' Only item 0 is compared, because each scan adds at most one label. A label already
			' present in the stored list is not added again, so each stored list keeps distinct
			' labels.
			If Section_Serial.C_Bar.A_Top.A_IBar.A_Label.Count > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.A_Top.A_IBar.A_Label.Count - 1
					If Section_List(k).C_Bar.A_Top.A_IBar.A_Label(j) = Section_Serial.C_Bar.A_Top.A_IBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.A_Top.A_IBar.A_Label.Add(Section_Serial.C_Bar.A_Top.A_IBar.A_Label(0))
				End If
			End If

			' This group and those below are guarded by C_Quantity rather than Count. C_Quantity
			' is assigned only in the same branch that adds the label, so a positive quantity
			' means item 0 exists.
			If Section_Serial.C_Bar.A_Top.B_MBar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.A_Top.B_MBar.A_Label.Count - 1
					If Section_List(k).C_Bar.A_Top.B_MBar.A_Label(j) = Section_Serial.C_Bar.A_Top.B_MBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.A_Top.B_MBar.A_Label.Add(Section_Serial.C_Bar.A_Top.B_MBar.A_Label(0))
				End If
			End If

			If Section_Serial.C_Bar.A_Top.C_KBar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.A_Top.C_KBar.A_Label.Count - 1
					If Section_List(k).C_Bar.A_Top.C_KBar.A_Label(j) = Section_Serial.C_Bar.A_Top.C_KBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.A_Top.C_KBar.A_Label.Add(Section_Serial.C_Bar.A_Top.C_KBar.A_Label(0))
				End If
			End If

			If Section_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.A_Top.D_K3Bar.A_Label.Count - 1
					If Section_List(k).C_Bar.A_Top.D_K3Bar.A_Label(j) = Section_Serial.C_Bar.A_Top.D_K3Bar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.A_Top.D_K3Bar.A_Label.Add(Section_Serial.C_Bar.A_Top.D_K3Bar.A_Label(0))
				End If
			End If

			' E_TBar's quantity is either 2 or unset, so this merge runs exactly when a typical
			' top bar was found at X.
			If Section_Serial.C_Bar.A_Top.E_TBar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.A_Top.E_TBar.A_Label.Count - 1
					If Section_List(k).C_Bar.A_Top.E_TBar.A_Label(j) = Section_Serial.C_Bar.A_Top.E_TBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.A_Top.E_TBar.A_Label.Add(Section_Serial.C_Bar.A_Top.E_TBar.A_Label(0))
				End If
			End If

			' The bottom main bar group uses a Count guard like the top main bar group.
			If Section_Serial.C_Bar.B_Bottom.A_IBar.A_Label.Count > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.B_Bottom.A_IBar.A_Label.Count - 1
					If Section_List(k).C_Bar.B_Bottom.A_IBar.A_Label(j) = Section_Serial.C_Bar.B_Bottom.A_IBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.B_Bottom.A_IBar.A_Label.Add(Section_Serial.C_Bar.B_Bottom.A_IBar.A_Label(0))
				End If
			End If

			If Section_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.B_Bottom.B_MBar.A_Label.Count - 1
					If Section_List(k).C_Bar.B_Bottom.B_MBar.A_Label(j) = Section_Serial.C_Bar.B_Bottom.B_MBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.B_Bottom.B_MBar.A_Label.Add(Section_Serial.C_Bar.B_Bottom.B_MBar.A_Label(0))
				End If
			End If

			If Section_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.B_Bottom.C_KBar.A_Label.Count - 1
					If Section_List(k).C_Bar.B_Bottom.C_KBar.A_Label(j) = Section_Serial.C_Bar.B_Bottom.C_KBar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.B_Bottom.C_KBar.A_Label.Add(Section_Serial.C_Bar.B_Bottom.C_KBar.A_Label(0))
				End If
			End If

			If Section_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).C_Bar.B_Bottom.D_K3Bar.A_Label.Count - 1
					If Section_List(k).C_Bar.B_Bottom.D_K3Bar.A_Label(j) = Section_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).C_Bar.B_Bottom.D_K3Bar.A_Label.Add(Section_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label(0))
				End If
			End If

			' This merge has no guard. It reads item 0 of C_A1, which the Select Case added for
			' distribution types 1 and 2. Spacing values are collected without duplicates, so one
			' section can list both D_A1 and E_A2.
			Existed_A_label = False
			For j = 0 To Section_List(k).D_Stirrup.B_Main_Stirrup.C_A1.Count - 1
				If Section_List(k).D_Stirrup.B_Main_Stirrup.C_A1(j) = Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1(0) Then
					Existed_A_label = True
					Exit For
				End If
			Next j
			If Not Existed_A_label Then
				Section_List(k).D_Stirrup.B_Main_Stirrup.C_A1.Add(Section_Serial.D_Stirrup.B_Main_Stirrup.C_A1(0))
			End If

			' Mid-bar labels are merged even though mid bars took no part in the match, so one
			' stored section can gather labels from different mid-bar entries.
			If Section_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).E_Bar_Typical_Mid.A_Bar_Label.Count - 1
					If Section_List(k).E_Bar_Typical_Mid.A_Bar_Label(j) = Section_Serial.E_Bar_Typical_Mid.A_Bar_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).E_Bar_Typical_Mid.A_Bar_Label.Add(Section_Serial.E_Bar_Typical_Mid.A_Bar_Label(0))
				End If
			End If
			' The guard checks A_Bar_Label but the body reads B_Stirrup_Label. This works because
			' both lists were filled in the same step and hold the same count.
			If Section_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count > 0 Then
				Existed_A_label = False
				For j = 0 To Section_List(k).E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1
					If Section_List(k).E_Bar_Typical_Mid.B_Stirrup_Label(j) = Section_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(0) Then
						Existed_A_label = True
						Exit For
					End If
				Next j
				If Not Existed_A_label Then
					Section_List(k).E_Bar_Typical_Mid.B_Stirrup_Label.Add(Section_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(0))
				End If
			End If

			' The first matching section wins, and its index is returned through Sec_ID. Later
			' sections are not examined.
			Existed = True
			Sec_ID = k 'Moi Them
			Exit For
' Mismatches land here and fall through to Next k. Reaching the end of the loop leaves Existed
' False.
Vi_Tri_1:
			'3.d Add Section
		Next k
		' With no match the new section is stored at Section_Num + 1. For example, Section_Num = 3
		' stores it at 4 and returns Sec_ID = 4. Section_List must have room for that index.
		If Not Existed Then
			Section_Num = Section_Num + 1
			Section_List(Section_Num) = Section_Serial
			Sec_ID = Section_Num
		End If
		'=========================================================
	End Sub
End Module
