''' <summary>
''' Shared helpers for the column design program: path lookups, small numeric utilities, and
''' routines that read the global story, story-group and column arrays to refresh form controls and
''' to derive bar counts, total bar area and bar positions in a section. Data arrays are read with
''' 1-based indexes up to their count globals, while list, grid and combo rows are 0-based, so row
''' i-1 shows item i. A story name resolves to a story index, and that index resolves to the first
''' group whose inclusive start–end range holds it. The bar functions then take a column index and
''' that group index to reach Data_Column_Properties_List.
''' </summary>
Module molFunc

    ' 01) RETURN APPLICATION PATH
    Public Function Return_App_Path() As String
        Dim mLocName As String
        '
        mLocName = System.Reflection.Assembly.GetExecutingAssembly.Location
        mLocName = System.IO.Path.GetDirectoryName(mLocName)

        ' Appends a backslash when one is missing, so callers can join a file name directly to the
        ' result.
        If Right(mLocName, 1) <> "\" Then
            mLocName = mLocName & "\"
        End If
        Return mLocName
    End Function

    ' 02) RETURN WINDOW TEMP PATH
    Public Function Return_Temp_Path() As String


        Dim mLocName As String

        mLocName = System.IO.Path.GetTempPath

        ' Same trailing-backslash rule as Return_App_Path, so both path helpers return a folder
        ' ending in a backslash.
        If Right(mLocName, 1) <> "\" Then
            mLocName = mLocName & "\"
        End If
        Return mLocName
    End Function

    ' 03) CHECK EVEN NUMBER
    Public Function NUMBER_Check_So_Chan(ByVal A As Integer) As Boolean
        Dim B As Integer
        ' Only the remainder B is used; for a negative odd A it is -1, which still gives False.
        Math.DivRem(A, 2, B)
        If B = 0 Then
            NUMBER_Check_So_Chan = True
        Else
            NUMBER_Check_So_Chan = False
        End If
    End Function

    ' 04) DIEN TICH MOT THANH THEP THEO FI
    Public Function Return_As_by_Fi(ByVal Fi As Integer) As Decimal
        ' Circle area from the diameter: Fi = 20 gives π·400/4 ≈ 314.16, and the Double result is
        ' converted to Decimal on return.
        Return Math.PI * Fi ^ 2 / 4
    End Function

    Public Sub Relist_Column_List()
        With frmMain.lstColumn
            .Items.Clear()
            ' Entry i of the 1-based column array becomes list row i-1, so selected index + 1 maps
            ' back to the column.
            For i As Integer = 1 To Data_Column_Num
                .Items.Add("Cột: " & Data_Column_List(i).A_Label.Trim)
            Next
        End With
    End Sub

    Public Sub Relist_Story_Table()
        With frmStory_Mod.Data1
            .Rows.Clear()
            ' Setting RowCount first creates the rows that the loop fills; column 0 shows the
            ' 1-based story number.
            .RowCount = Data_Story_Num
            For i As Integer = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
            Next
            .ClearSelection()
        End With
    End Sub

    Public Sub FORM_Set_Combo_Select_Item(ByRef cboCombo As ComboBox, ByVal tItem As String)
        Dim nItem As Integer
        If cboCombo.Items.Count = 0 Then Exit Sub
        nItem = cboCombo.Items.Count
        ' Every item is checked without exiting the loop, so with duplicates the last match is
        ' selected; with no match the selection is left unchanged.
        For i As Integer = 1 To nItem
            If cboCombo.Items(i - 1) = tItem Then cboCombo.SelectedIndex = i - 1
        Next
    End Sub

    Public Function Return_Story_ID_by_Name(ByVal Story_Name As String) As Integer
        For i As Integer = 1 To Data_Story_Num
            ' The label is trimmed but Story_Name is not, so a name with surrounding spaces does
            ' not match; the result stays 0 when nothing is found.
            If Data_Story_List(i).A_Label.Trim = Story_Name Then
                Return_Story_ID_by_Name = i
                Exit For
            End If
        Next

    End Function


    Public Function Return_Story_Group_ID_by_Story_Name(ByVal Story_Name As String) As Integer
        Dim mStory_ID As Integer = Return_Story_ID_by_Name(Story_Name)
        For i As Integer = 1 To Data_Story_Group_Num
            ' Ranges are inclusive and the first containing group wins; the result is 0 when none
            ' contains the story.
            If Data_Story_Group_List(i).A_Story_Start <= mStory_ID And Data_Story_Group_List(i).B_Story_End >= mStory_ID Then
                Return_Story_Group_ID_by_Story_Name = i
                Exit For
            End If
        Next
    End Function

    Public Function Return_Story_Group_Name_by_ID(ByVal GStory_ID As Integer) As String
        Dim Story_Group_Name As String = "Story "
        With Data_Story_Group_List(GStory_ID)
            ' The story count in the group picks the format: one story gives "Story 3", two give
            ' "Story 3, 4", and more give "Story 3~ 6" from the first and last labels.
            Select Case .B_Story_End - .A_Story_Start + 1
                Case 1
                    Story_Group_Name = Story_Group_Name & Data_Story_List(.A_Story_Start).A_Label.Trim

                Case 2
                    Story_Group_Name = Story_Group_Name & Data_Story_List(.A_Story_Start).A_Label.Trim & ", " & Data_Story_List(.B_Story_End).A_Label.Trim
                Case Else
                    Story_Group_Name = Story_Group_Name & Data_Story_List(.A_Story_Start).A_Label.Trim & "~ " & Data_Story_List(.B_Story_End).A_Label.Trim
            End Select
        End With
        '
        Return_Story_Group_Name_by_ID = Story_Group_Name
    End Function


    Public Function Return_Tong_Hop_So_Luong_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As String
        Dim KetQua As String = ""
        Dim nThep_Main_X As Integer
        Dim nThep_Main_Y As Integer
        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            Select Case .A_Kieu_Bo_Tri
                ' Other arrangement types fall through and return an empty string.
                Case SYS_ID_BAR_KIEU_BO_TRI_01_DEU
                    ' Perimeter count with shared corners: nCx = 3 and nCy = 4 give 2·3 + 2·4 - 4
                    ' = 10 bars, and nThep_Main_Y is half of that, 5.
                    nThep_Main_X = 2 * .E_nCx + 2 * .F_nCy - 4
                    nThep_Main_Y = .E_nCx + .F_nCy - 2
                    If .D_Fi_Use_Sub = False Then
                        KetQua = nThep_Main_X & Chr(216) & .B_Fi_Main
                    Else
                        ' With sub bars in use, the perimeter is split equally: 5 main bars plus 5
                        ' sub bars for the example above.
                        KetQua = nThep_Main_Y & Chr(216) & .B_Fi_Main & " + " & nThep_Main_Y & Chr(216) & .C_Fi_Sub
                    End If
            End Select
        End With
        '
        Return_Tong_Hop_So_Luong_Thep_Doc = KetQua
    End Function


    Public Function Return_Tong_Hop_Dien_Tich_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Decimal
        Dim nThep_Main_X As Integer
        Dim nThep_Main_Y As Integer
        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            Select Case .A_Kieu_Bo_Tri
                Case SYS_ID_BAR_KIEU_BO_TRI_01_DEU
                    nThep_Main_X = 2 * .E_nCx + 2 * .F_nCy - 4
                    nThep_Main_Y = .E_nCx + .F_nCy - 2
                    If .D_Fi_Use_Sub = False Then
                        ' Uses the same counts as Return_Tong_Hop_So_Luong_Thep_Doc: 10 bars of Fi
                        ' 20 give 10 × 314.16 / 100 ≈ 31.42; other arrangement types return 0.
                        Return_Tong_Hop_Dien_Tich_Thep_Doc = nThep_Main_X * Return_As_by_Fi(.B_Fi_Main) / 100
                    Else
                        Return_Tong_Hop_Dien_Tich_Thep_Doc = nThep_Main_Y * Return_As_by_Fi(.B_Fi_Main) / 100 + nThep_Main_Y * Return_As_by_Fi(.C_Fi_Sub) / 100
                    End If
            End Select
        End With
    End Function

    Public Function Return_Draw_General_Model_Col_Max() As Integer
        Dim Card_Width As Decimal
        Dim Col_Num As Integer
        ' Drawing width left after both margins and the first offset, cut to a whole number by
        ' Int.
        Card_Width = Int(frmMain.picModel.Width - SYS_FRAME_GENERAL_LEFT - SYS_FRAME_GENERAL_RIGHT - SYS_FRAME_GENERAL_X1)
        ' Assigning the quotient to an Integer rounds to the nearest value, with halves going to
        ' even, instead of truncating.
        Col_Num = Card_Width / SYS_FRAME_GENERAL_DX


        Return_Draw_General_Model_Col_Max = Col_Num
    End Function

    Public Function Return_SNode_Position_by_ID(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal SNode_ID As Integer) As POSITION_INFO
        Dim nCx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nCy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Cx As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
        Dim Cy As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy
        '
        Dim LeftX As Decimal
        Dim RightX As Decimal
        Dim LenX As Decimal
        Dim BotY As Decimal
        Dim TopY As Decimal
        Dim LenY As Decimal
        '
        Dim dx As Decimal
        Dim dy As Decimal
        Dim Ao As Decimal = SYS_DESIGN_Bar_Ao


        ' Bars sit Ao inside each face; the side at +Cy/2 is the one named BotY, so Y grows toward
        ' that side.
        LeftX = -Cx / 2 + Ao
        RightX = Cx / 2 - Ao

        BotY = Cy / 2 - Ao
        TopY = -Cy / 2 + Ao

        ' nCx and nCy must each be at least 2, because each spacing divides by one less than the
        ' bar count on that side.
        dx = (RightX - LeftX) / (nCx - 1)
        dy = (BotY - TopY) / (nCy - 1)

        With Return_SNode_Position_by_ID
            ' Node IDs run round the perimeter: nCx-1 along BotY going right, nCy-1 along RightX
            ' toward TopY, nCx-1 along TopY going left, then the rest along LeftX. With nCx = nCy
            ' = 3, IDs 1 and 2 lie on BotY, 3 is the RightX/BotY corner, 5 the RightX/TopY corner,
            ' 7 the LeftX/TopY corner, and 8 is the last of 8.
            If SNode_ID <= (nCx - 1) Then
                .A_X = LeftX + (SNode_ID - 1) * dx
                .B_Y = BotY
            ElseIf SNode_ID <= (nCx + nCy - 2) Then
                .A_X = RightX
                .B_Y = BotY - (SNode_ID - nCx) * dy
            ElseIf SNode_ID <= (2 * nCx + nCy - 3) Then
                .A_X = RightX - (SNode_ID - nCx - nCy + 1) * dx
                .B_Y = TopY
            Else
                .A_X = LeftX
                .B_Y = TopY + (SNode_ID - 2 * nCx - nCy + 2) * dy
            End If
        End With
    End Function

    Public Function CHECK_Tiet_Dien_Can_2_Nhom_Thep(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Boolean

        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            ' Two bar groups are needed as soon as either side has more than four bars.
            If .E_nCx <= 4 And .F_nCy <= 4 Then
                CHECK_Tiet_Dien_Can_2_Nhom_Thep = False
            Else
                CHECK_Tiet_Dien_Can_2_Nhom_Thep = True
            End If
        End With

    End Function

    ''' <summary>
    ''' Untyped ByRef parameters are Object, so any two variables can be swapped through the Object
    ''' temporary.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tri(ByRef Value1, ByRef Value2)
        Dim mValue As Object
        '
        mValue = Value1
        Value1 = Value2
        Value2 = mValue
    End Sub

End Module
