Namespace Ve_Cot
''' <summary>
''' Frame-block helpers that Ve_Cot's mdl2 imports (vallavan.Ve_Cot.mdlAddFrameBlocks).
''' </summary>
Module mdlAddFrameBlocks
    ''' <summary>
    ''' Height suffix of the FRAME_BLOCK_2_/21_/3_/31_ template blocks: the frame heights 2500, 2700,
    ''' 2900 and 3100 have their own block, 3600 uses the 3100 one, any other height none.
    ''' </summary>
    Public Function Get_SYS_Frame_Cy() As String
        Select Case SYS_Frame_Cy
            Case 2500, 2700, 2900, 3100
                Return CStr(SYS_Frame_Cy)
            Case 3600
                Return "3100"
        End Select
        Return ""
    End Function
End Module
End Namespace
