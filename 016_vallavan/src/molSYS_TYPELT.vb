Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The records of the 014 lintel set (VELANHTO1, VLTOV1, TKLANHTO1): the settings saved in
''' Data\Tem_lt.dwg, and one lintel read back from the "^" XData that Draw_LanhTo_LT writes.
''' </summary>
Module molSYS_TYPELT

    ''' <summary>
    ''' Written whole by FilePut into a Random file, so the width list has a fixed length.
    ''' </summary>
    Public Structure WORK_LOG_INFO_LT
        Public is_Lanhto As Boolean
        Public Kichthuoc_B As Integer
        Public Kichthuoc_T As Integer
        Public Kichthuoc_L1 As Integer
        Public Config_Lke As Integer
        Public Config_PLWidth As Integer
        <VBFixedString(100)> Public Config_Width_Index As String
        Public Config_Plan_DScale As Integer
    End Structure

    ''' <summary>
    ''' One lintel (Type_ID 1) or lintel with canopy (Type_ID 2). Kichthuoc_L is the opening between
    ''' the two picks, Kichthuoc_Lth the full length with both bearings. The section and its bars
    ''' follow from the opening: up to 1000 a flat lintel 60 thick with d8 bars, above it a beam
    ''' L/10 high (rounded up to 50, at least 150) with d12 to d16; one bar a row for each 110 of
    ''' wall width.
    ''' </summary>
    Public Structure STR_ELEMENT_INFO_LT
        Public Type_ID As Integer
        Public Kichthuoc_L As Integer
        Public Kichthuoc_Lth As Integer
        Public Kichthuoc_B As Integer
        Public Kichthuoc_L1 As Integer
        Public Kichthuoc_T As Integer
        Public Quantity As Integer
        Public P1 As Point2d
        Public P2 As Point2d

        Public Function WGet_H_LT() As Integer
            If Type_ID = SYS_ID_TYPE_01_LANHTO And Kichthuoc_L <= 1000 Then Return 60
            Return Math.Max(150, Math.Ceiling(Kichthuoc_L / 500) * 50)
        End Function

        Public Function WGet_Fi_LT() As Integer
            If WGet_H_LT() <= 70 Then Return 8
            If Kichthuoc_L <= 2000 Then Return 12
            If Kichthuoc_L <= 3000 Then Return 14
            Return 16
        End Function

        Public Function WGet_Bar_Num_LT() As Integer
            Return Math.Max(1, Kichthuoc_B \ 110)
        End Function

        ''' <summary>
        ''' LT-k or LOV-k, k being the element's group in Data_Element_List (same type, L and B, and
        ''' for a canopy the same L1 and T), so the schedule, the sections and the plan agree.
        ''' </summary>
        Public Function WGet_Label_LT() As String
            Dim k As Integer
            For k = 1 To Data_Element_Num
                With Data_Element_List(k)
                    If .Type_ID = Type_ID And .Kichthuoc_L = Kichthuoc_L And .Kichthuoc_B = Kichthuoc_B Then
                        If Type_ID <> SYS_ID_TYPE_02_O_VANG Then Exit For
                        If .Kichthuoc_L1 = Kichthuoc_L1 And .Kichthuoc_T = Kichthuoc_T Then Exit For
                    End If
                End With
            Next
            If Type_ID = SYS_ID_TYPE_02_O_VANG Then Return "LOV-" & k
            Return "LT-" & k
        End Function
    End Structure

End Module
