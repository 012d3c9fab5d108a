Namespace Ve_Cot
''' <summary>
''' Tie zones of a column in one story group, for the tie count of the combined elevation
''' (mdlThongKe): the dense zone at each end takes a sixth of the clear height (story height less
''' beam depth) rounded up to 10, as VeMCDocCot draws it, and the middle zone the rest.
''' </summary>
Module StirrupZones
    Public Function GetL1(Col_ID As Integer, GStory_ID As Integer) As Double
        Return Math.Ceiling(Clear_Height(GStory_ID) / 6 / 10) * 10
    End Function

    Public Function GetL2(Col_ID As Integer, GStory_ID As Integer) As Double
        Return Clear_Height(GStory_ID) - 2 * GetL1(Col_ID, GStory_ID)
    End Function

    Private Function Clear_Height(GStory_ID As Integer) As Double
        Dim Story As DATA_STORY_INFO = Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start)
        Return Story.B_Height - Story.D_Beam
    End Function
End Module
End Namespace
