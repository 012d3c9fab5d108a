' Lays out one schedule block as drawing geometry for the group of TK_List entries headed at
' CK_ID, then attaches a text record of its totals to a short line. Draw_TK_Unit gets the row
' count from GET_CK_SLTK and walks the entries that follow the header. It hands each row to a
' per-type Add_TK_TypeN_Ex drawer and accumulates mass per D_Fi value. It then draws the column
' lines, a sorted per-D_Fi summary, the group name and a closing line. The ByRef Current_Point is
' moved to the block's bottom-left corner, so successive calls stack blocks downward.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.Geometry
Partial Module molThongKe

	''' <summary>
	''' Dim in a Structure declares public fields, so every member here is reachable from outside;
	''' B_Name is marked as a 20-character fixed string, and the code below trims it before drawing.
	''' </summary>
	Public Structure Thong_Ke_Info
		Dim A_Symbol As Integer
		<VBFixedString(20)> Public B_Name As String
		Dim C_Type As Integer
		Dim D_Fi As Integer
		Dim E_SL As Integer
		Dim F_L1 As Integer
		Dim G_L2 As Integer
		Dim H_L3 As Integer
		Dim I_L4 As Integer
		Dim J_L5 As Integer
		Dim K_L6 As Integer
		Dim L_L7 As Integer
		Dim M_M As Integer
		Dim N_R As Integer
        Dim P_D As Integer
        Dim Q_H As Integer
    End Structure

    ''' <summary>
    ''' CK_ID indexes the group's header entry in TK_List: its B_Name becomes the block label and
    ''' its E_SL multiplies every row quantity. The rows are the CK_SLTK entries right after it, and
    ''' all column positions are fixed offsets from Current_Point.X, spanning 0 to 1890.
    ''' </summary>
    Public Sub Draw_TK_Unit(ByVal CK_ID As Integer,
                            ByRef Current_Point As Autodesk.AutoCAD.Geometry.Point3d)
        Dim XPointInsert, YPointInsert, myHeight As Decimal
        ' SL_Fi_temp and mySum are parallel 1-based tables: slot j holds one distinct D_Fi value
        ' and the mass summed for it. Slot 0 is never used, so there is room for ten distinct
        ' values.
        Dim CK_SLTK, SL_Fi_temp(0 To 10) As Integer
        Dim TL_temp As Decimal
        Dim A_Char As String
        Dim Type_Count As Integer
        Dim mySum(0 To 10), mySum_temp As Decimal
        Dim Type_Add As Boolean
        ' TK_Row counts row-height units used so far, not rows, because some types take two units.
        Dim TK_Row = 0
        CK_SLTK = GET_CK_SLTK(CK_ID)
        ' An empty group draws nothing and leaves Current_Point unchanged.
        If CK_SLTK = 0 Then Exit Sub
        XPointInsert = Current_Point.X
        YPointInsert = Current_Point.Y
        myHeight = YPointInsert
        Dim LT_Mass As Decimal
        Type_Count = 0
        For i = 1 To CK_SLTK
            With TK_List(CK_ID + i)

                ' Types 29, 37 and 40 take two row heights. Example: rows of type 1, 29, 3 give
                ' TK_Row 1, 3, 4, so their bottoms fall at Y-1h, Y-3h and Y-4h.
                Select Case .C_Type
                    Case 29, 37, 40
                        TK_Row = TK_Row + 2
                    Case Else
                        TK_Row = TK_Row + 1
                End Select
                ' myHeight is the bottom edge of the current row; after the loop it is the bottom
                ' of the last row, which the closing lines and summary depend on.
                myHeight = YPointInsert - TK_Row * SYS_TK_ROW_HEIGHT
                ' Every row except the last gets a separator under it, in the spans 150–250 and
                ' 855–1890 only; the last row is closed by the full-width line after the loop.
                If i < CK_SLTK Then
                    Add_Line(XPointInsert + 150, myHeight, _
                            XPointInsert + 250, myHeight, _
                            LA_BT)
                    Add_Line(XPointInsert + 855, myHeight, _
                            XPointInsert + 1890, myHeight, _
                            LA_BT)
                End If


                ' Each drawer gets the row's left edge (X+150) and bottom edge, the trimmed name,
                ' the length fields its type uses, D_Fi, the row's E_SL and the header's E_SL.
                Select Case .C_Type
                    Case 1
                        Add_TK_Type1_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .G_L2, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 3
                        Add_TK_Type3_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .G_L2, .M_M, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 5
                        Add_TK_Type5_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 8
                        Add_TK_Type8_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 12
                        Add_TK_Type12_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .M_M, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 13
                        Add_TK_Type13_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .M_M, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 15
                        Add_TK_Type15_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .P_D, .M_M, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 16
                        Add_TK_Type16_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 17
                        Add_TK_Type17_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 20
                        Add_TK_Type20_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 21
                        Add_TK_Type21_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .I_L4, .J_L5, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 23
                        Add_TK_Type23_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .I_L4, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 24
                        Add_TK_Type24_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .I_L4, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 27
                        Add_TK_Type27_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 29
                        Add_TK_Type29_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .M_M, .Q_H, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 37
                        Add_TK_Type37_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 38
                        Add_TK_Type38_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .H_L3, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)
                    Case 40
                        Add_TK_Type40_Ex((XPointInsert + 150), myHeight, .B_Name.Trim(), .F_L1, .G_L2, .N_R, .D_Fi, .E_SL, TK_List(CK_ID).E_SL)

                    ' These types draw no row content, and neither do types not listed at all, but
                    ' both still take one row height and still add to the mass totals below.
                    Case 2
                    Case 4
                    Case 6
                    Case 7
                    Case 9
                    Case 10
                    Case 11
                    Case 14
                    Case 18
                    Case 19
                    Case 22
                    Case 25
                    Case 26
                    Case 28
                    Case 39

                End Select
            End With
            ' Mass is the adjusted length times Fi_To_Mass(D_Fi) / 1000, times the row and header
            ' quantities. Example: length 2000, Fi_To_Mass 0.888, row E_SL 4, header E_SL 2 gives
            ' 1.776 × 4 × 2 = 14.208.
            TL_temp = Get_TK_TL(CK_ID + i)
            TL_temp = Hieu_Chinh_Chieu_Dai(TL_temp, TK_List(CK_ID + i).D_Fi)
            LT_Mass = ((TL_temp * Fi_To_Mass(TK_List(CK_ID + i).D_Fi)) _
                        / 1000) * TK_List(CK_ID + i).E_SL * TK_List(CK_ID).E_SL
            ' A linear search adds the mass to an existing D_Fi slot; if no slot matches, the
            ' value opens the next slot.
            Type_Add = False
            For j = 1 To Type_Count
                If TK_List(CK_ID + i).D_Fi = SL_Fi_temp(j) Then
                    mySum(j) = mySum(j) + LT_Mass
                    Type_Add = True
                    Exit For
                End If
            Next
            If Type_Add = False Then
                Type_Count = Type_Count + 1
                SL_Fi_temp(Type_Count) = TK_List(CK_ID + i).D_Fi
                mySum(Type_Count) = LT_Mass
            End If
        Next
        ' Closes the last row across the full table width.
        Add_Line(XPointInsert + 150, myHeight, _
                XPointInsert + 1890, myHeight, _
                 LA_BT())


        ' The vertical column lines run from the block's top (the original Y) down to the last
        ' row's bottom.
        Add_Line(XPointInsert + 250, YPointInsert, _
                XPointInsert + 250, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 855, YPointInsert, _
                XPointInsert + 855, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 980, YPointInsert, _
                XPointInsert + 980, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 1200, YPointInsert, _
                XPointInsert + 1200, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 1325, YPointInsert, _
                XPointInsert + 1325, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 1450, YPointInsert, _
                XPointInsert + 1450, myHeight, _
                LA_BT)
        Add_Line(XPointInsert + 1670, YPointInsert, _
                XPointInsert + 1670, myHeight, _
                LA_BT)


        Dim myHeight_temp As Integer
        ' An exchange sort orders the slots by ascending D_Fi and swaps mySum alongside so the
        ' pairs stay aligned, e.g. 16, 10, 12 becomes 10, 12, 16. myHeight_temp is reused only as
        ' the swap temporary.
        For i = 1 To Type_Count - 1
            For j = i + 1 To Type_Count
                If SL_Fi_temp(i) > SL_Fi_temp(j) Then

                    myHeight_temp = SL_Fi_temp(i)
                    mySum_temp = mySum(i)
                    SL_Fi_temp(i) = SL_Fi_temp(j)
                    mySum(i) = mySum(j)
                    SL_Fi_temp(j) = myHeight_temp
                    mySum(j) = mySum_temp
                End If
            Next
        Next
        ' The summary sits in a band below the last row; that band is added to the block height
        ' when myHeight is lowered further down.
        Add_Text_L_SMText_3((XPointInsert + 170),
                            myHeight - 74, _
                            "Tổng hợp thép theo đường kính (kg):", _
                            25, _
                            LA_TEXT())

        ' Up to five entries fit on one line at myHeight-74, spaced 220 apart from X+650. With six
        ' or more, the first five move up to -43 and the rest go on a lower line at -83. Example:
        ' with seven groups, entries 6 and 7 sit at X+650 and X+870 on the lower line. More than
        ' ten groups would not fit in the lower line's layout.
        If Type_Count < 6 Then
            For k = 1 To Type_Count
                ' "%%c" is the AutoCAD text code for the diameter symbol. Math.Round on a Decimal
                ' rounds halves to even, so 14.25 shows as 14.2.
                A_Char = "%%c" & SL_Fi_temp(k).ToString.Trim & ": " & Math.Round(mySum(k), 1).ToString.Trim
                Add_Text_L_SMText_3((XPointInsert + 650) + (k - 1) * 220,
                                    myHeight - 74, _
                                    A_Char, _
                                    25, _
                                    LA_TEXT())
            Next

        Else
            For k = 1 To 5
                A_Char = "%%c" & SL_Fi_temp(k).ToString.Trim & ": " & Math.Round(mySum(k), 1).ToString.Trim
                Add_Text_L_SMText_3((XPointInsert + 650) + (k - 1) * 220,
                                    myHeight - 43, _
                                    A_Char, _
                                    25, _
                                    LA_TEXT())
            Next
            For k = 1 To Type_Count - 5
                A_Char = "%%c" & SL_Fi_temp(k + 5).ToString.Trim & ": " & Math.Round(mySum(k + 5), 1).ToString.Trim
                Add_Text_L_SMText_3((XPointInsert + 650) + (k - 1) * 220,
                                    myHeight - 83, _
                                    A_Char, _
                                    25, _
                                    LA_TEXT())
            Next
        End If

        ' The summary band is one row height tall; this is the block's final bottom edge.
        myHeight = myHeight - SYS_TK_ROW_HEIGHT
        ' The group name is centred vertically over the whole block, from the original top to the
        ' new bottom.
        Add_CK_Name(TK_List(CK_ID).B_Name.Trim, TK_List(CK_ID).E_SL, _
                     XPointInsert, (myHeight + YPointInsert) / 2)
        Add_Line(XPointInsert, myHeight, _
               XPointInsert + 1890, myHeight, _
                LA_BT)
        ' The caller's point moves to the block's bottom-left corner, so the next call draws
        ' directly below.
        Current_Point = New Autodesk.AutoCAD.Geometry.Point3d(XPointInsert, myHeight, 0.0R)

        Dim Sum_temp, mySum_all As Decimal
        For k = 1 To Type_Count
            ' With Option Strict Off, a String plus a Decimal is numeric addition, so Sum_temp
            ' ends as the total of the rounded group masses, e.g. 14.2 + 3.5 = 17.7.
            Sum_temp = Math.Round(mySum(k), 1).ToString.Trim + Sum_temp

        Next

        Dim ID_DAM_temp As Decimal
        Dim LxH1_temp As String
        Dim LxH2_temp As String
        Dim LxH3_temp As String
        Dim LxH4_temp As String
        Dim LxH5_temp As String
        Dim LxH6_temp As String
        Dim LxH7_temp As String

        Dim LxH8_temp As String
        Dim LxH9_temp As String
        Dim LxH10_temp As String

        ' The values are read from the current user's registry key. A missing value yields
        ' Nothing, which converts to 0 for mySum_all, so none of the branches below runs.
        ID_DAM_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "Bdam", Nothing)
        mySum_all = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "idam", Nothing)
        LxH1_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 1, Nothing)
        LxH2_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 2, Nothing)
        LxH3_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 3, Nothing)
        LxH4_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 4, Nothing)
        LxH5_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 5, Nothing)
        LxH6_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 6, Nothing)
        LxH7_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 7, Nothing)
        LxH8_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 8, Nothing)
        LxH9_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 9, Nothing)
        LxH10_temp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & 10, Nothing)
        ' mySum_all chooses how many LxH values (1 to 10) are appended. The record reads
        ' total^count^Bdam^LxH1^…^LxHn; for example, a count of 2 gives "17.7^2^Bdam^LxH1^LxH2"
        ' with the read values in place. Any other count attaches nothing.
        If mySum_all = 1 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp
            ' The record is carried by a 10-unit line at the block's new bottom-left corner.
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 2 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 3 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                             & "^" & LxH2_temp _
                             & "^" & LxH3_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 4 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 5 Then

            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp

            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 6 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp _
                             & "^" & LxH6_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 7 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp _
                             & "^" & LxH6_temp _
                             & "^" & LxH7_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 8 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp _
                             & "^" & LxH6_temp _
                             & "^" & LxH7_temp _
                             & "^" & LxH8_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 9 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp _
                             & "^" & LxH6_temp _
                             & "^" & LxH7_temp _
                             & "^" & LxH8_temp _
                             & "^" & LxH9_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        ElseIf mySum_all = 10 Then
            Dim LxH_Dam_View_temp As String

            LxH_Dam_View_temp = Sum_temp & "^" & mySum_all & "^" & ID_DAM_temp & "^" & LxH1_temp _
                                & "^" & LxH2_temp _
                                & "^" & LxH3_temp _
                             & "^" & LxH4_temp _
                             & "^" & LxH5_temp _
                             & "^" & LxH6_temp _
                             & "^" & LxH7_temp _
                             & "^" & LxH8_temp _
                             & "^" & LxH9_temp _
                             & "^" & LxH10_temp
            Add_Line_Xdata_DAM(XPointInsert, myHeight, XPointInsert + 10, myHeight, LxH_Dam_View_temp)
        Else
        End If

    End Sub

End Module
