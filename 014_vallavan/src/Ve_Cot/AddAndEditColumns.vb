' Reorders and duplicates columns that are stored across parallel global arrays: the column list,
' per-story-group properties, and the X and Y stirrup arrays indexed by column, story group and
' stirrup slot. SwapColumn and CopyColumnFrom apply the same index operation to every array so
' that one column index keeps pointing at matching data everywhere. Story groups and stirrup slots
' are walked from 1, so index 0 of those dimensions is left as it is.
Namespace Ve_Cot
Public Module AddAndEditColumns

    ''' <summary>
    ''' Exchanges two columns at one story group and one stirrup slot; the other slots are handled
    ''' by the caller's loops.
    ''' </summary>
    Public Sub Swap(ByRef swapArray As STIRRUP_INFO(,,), ByVal first As Integer, ByVal second As Integer, ByVal Story_ID As Integer, ByVal STR_X_ID As Integer)
        Dim x As STIRRUP_INFO = swapArray(first, Story_ID, STR_X_ID)
        swapArray(first, Story_ID, STR_X_ID) = swapArray(second, Story_ID, STR_X_ID)
        swapArray(second, Story_ID, STR_X_ID) = x
    End Sub

    Public Sub Swap(ByRef swapArray As DATA_COLUMN_PROPERTIES_INFO(,), ByVal first As Integer, ByVal second As Integer, ByVal Story_ID As Integer)
        Dim x As DATA_COLUMN_PROPERTIES_INFO = swapArray(first, Story_ID)
        swapArray(first, Story_ID) = swapArray(second, Story_ID)
        swapArray(second, Story_ID) = x
    End Sub

    Public Sub Swap(ByRef swapArray As DATA_COLUMN_INFO(), ByVal first As Integer, ByVal second As Integer)
        Dim x As DATA_COLUMN_INFO = swapArray(first)
        swapArray(first) = swapArray(second)
        swapArray(second) = x
    End Sub

    ''' <summary>
    ''' For example, i = 2 and j = 5 exchanges columns 2 and 5 in the column list and in every story
    ''' group and stirrup slot, so both columns keep all their data.
    ''' </summary>
    Public Sub SwapColumn(frm As frmMain, ByVal i As Integer, ByVal j As Integer)
        Swap(Data_Column_List, i, j)
        For SG = 1 To Data_Story_Group_Num
            Swap(Data_Column_Properties_List, i, j, SG)
            For x = 1 To Stirrup_Max_Num
                Swap(Data_Column_Stirrup_X_List, i, j, SG, x)
            Next
            For x = 1 To Stirrup_Max_Num
                Swap(Data_Column_Stirrup_Y_List, i, j, SG, x)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Overwrites column j with column i in every array; column i is left unchanged, and j's
    ''' previous contents are lost.
    ''' </summary>
    Public Sub CopyColumnFrom(frm As frmColumn_Add, ByVal i As Integer, ByVal j As Integer)
        Data_Column_List(j) = Data_Column_List(i)
        For SG = 1 To Data_Story_Group_Num
            Data_Column_Properties_List(j, SG) = Data_Column_Properties_List(i, SG)
            For x = 1 To Stirrup_Max_Num
                Data_Column_Stirrup_X_List(j, SG, x) = Data_Column_Stirrup_X_List(i, SG, x)
            Next
            For x = 1 To Stirrup_Max_Num
                Data_Column_Stirrup_Y_List(j, SG, x) = Data_Column_Stirrup_Y_List(i, SG, x)
            Next
        Next
    End Sub


End Module
End Namespace
