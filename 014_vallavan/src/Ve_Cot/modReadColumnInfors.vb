' Appends each supplied column definition to the module-wide column tables, giving it a unique
' label and a story range. For each column, the 1-based Data_Column_List grows by one. The two-
' and three-dimensional property and stirrup arrays are then rebuilt one row larger by copying
' through temporaries, because ReDim Preserve can only grow the last dimension. The new row gets
' its section size and existence flags, default rebar is set by its ID, and the model start column
' is shifted when columns outnumber the drawing maximum. Data_Story_Num and Stirrup_Max_Num must
' already be set before the call.
Namespace Ve_Cot
Module modReadColumnInfors
    Public Sub Project_Read_ColumnInfor(clids As List(Of ColumnInfor), Story_End As Integer, Optional start_story_ID As Integer = -1)
        Dim tStart_Story As Integer

        ' A negative start, which is the default, makes the range begin at story index 0, so start
        ' -1 with Story_End 3 marks stories 1 to 3 as present.
        If start_story_ID < 0 Then
            tStart_Story = 0
        Else
            tStart_Story = start_story_ID
        End If
        For Each col As ColumnInfor In clids
            Debug.Print("Project_Read_ColumnInfor add col=" & col.Name & " Data_Column_Num=" & Data_Column_Num & " Data_Column_List=" & Data_Column_List.Length)
            Dim tLabel = col.Name
            Dim tQuanity = col.Count
            ' Appends "*" until no existing trimmed label matches, so adding "C1" when "C1" and
            ' "C1*" exist yields "C1**"; the count check skips the lookup on an empty table.
            While Data_Column_Num > 0 AndAlso Data_Column_List.Any(Function(x) x.A_Label IsNot Nothing AndAlso x.A_Label.Trim = tLabel)
                tLabel = tLabel & "*"
            End While
            ' Slot 0 is never filled here, so records live at indices 1 to Data_Column_Num.
            Data_Column_Num = Data_Column_Num + 1
            ReDim Preserve Data_Column_List(Data_Column_Num)
            With Data_Column_List(Data_Column_Num)
                .A_Label = tLabel
                .B_Story_Start = tStart_Story
                .C_Story_End = Story_End
                .D_Quantity = tQuanity
                .F_Rectangle = True
            End With
            Dim tTmp(,) As Object
            Dim tTmp2(,,) As Object
            ' Rows 1 to Data_Column_Num - 1 hold the old data, and the last row is left empty for
            ' the new column.
            ReDim tTmp(Data_Column_Num, Data_Story_Num)
            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    tTmp(Col_ID, Story_ID) = Data_Column_Properties_List(Col_ID, Story_ID)
                Next
            Next
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    Data_Column_Properties_List(Col_ID, Story_ID) = tTmp(Col_ID, Story_ID)
                Next
            Next
            ReDim tTmp(0, 0)
            ' Sets flags over the requested range, including index 0 when the start defaulted to
            ' 0.
            For Story_ID = tStart_Story To Story_End
                With Data_Column_Properties_List(Data_Column_Num, Story_ID)
                    .A_Exist = True
                    .B_Section.A_Cx = col.B
                    .B_Section.B_Cy = col.H
                    .E_New = True
                End With
            Next

            ' Walks every story so the new row is fully defined, with the section size everywhere
            ' and A_Exist true only from tStart_Story to Story_End; with 5 stories, start 2 and
            ' end 3, stories 1, 4 and 5 are false.
            For Story_ID = 1 To Data_Story_Num
                With Data_Column_Properties_List(Data_Column_Num, Story_ID)
                    .B_Section.A_Cx = col.B
                    .B_Section.B_Cy = col.H
                    .E_New = True
                End With
                If Story_ID < tStart_Story OrElse Story_ID > Story_End Then
                    Data_Column_Properties_List(Data_Column_Num, Story_ID).A_Exist = False
                Else
                    Data_Column_Properties_List(Data_Column_Num, Story_ID).A_Exist = True
                End If
            Next

            ' Both stirrup directions grow by the same copy pattern, and one temporary is reused
            ' because the X and Y arrays share dimensions.
            ReDim tTmp2(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    For Stirrup_ID = 1 To Stirrup_Max_Num
                        tTmp2(Col_ID, Story_ID, Stirrup_ID) = Data_Column_Stirrup_X_List(Col_ID, Story_ID, Stirrup_ID)
                    Next
                Next
            Next
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    For Stirrup_ID = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_X_List(Col_ID, Story_ID, Stirrup_ID) = tTmp2(Col_ID, Story_ID, Stirrup_ID)
                    Next
                Next
            Next
            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    For Stirrup_ID = 1 To Stirrup_Max_Num
                        tTmp2(Col_ID, Story_ID, Stirrup_ID) = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Stirrup_ID)
                    Next
                Next
            Next
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            For Col_ID = 1 To Data_Column_Num - 1
                For Story_ID = 1 To Data_Story_Num
                    For Stirrup_ID = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Stirrup_ID) = tTmp2(Col_ID, Story_ID, Stirrup_ID)
                    Next
                Next
            Next
            ' Shrinking the temporaries releases the copies before the next column is processed.
            ReDim tTmp2(0, 0, 0)
            Call Column_AutoDesign_by_ID(Data_Column_Num) ' set default rebar
            Dim tMax = Return_Draw_General_Model_Col_Max()
            Debug.Print("Project_Read_ColumnInfor AutoDesign tMax=" & tMax & " Data_Column_Num=" & Data_Column_Num & " Data_Column_List=" & Data_Column_List.Length)
            ' When there are more columns than the drawing maximum, the start ID moves so that it
            ' and the newest column span tMax IDs; 12 columns with tMax 10 gives a start of 3,
            ' covering 3 to 12.
            If tMax < Data_Column_Num Then
                SYS_General_Model_Col_Start_ID = Data_Column_Num - tMax + 1
            End If
        Next
        Debug.Print("end Project_Read_ColumnInfor Data_Column_Num=" & Data_Column_Num & " Data_Column_List=" & Data_Column_List.Length)
    End Sub
End Module
End Namespace
