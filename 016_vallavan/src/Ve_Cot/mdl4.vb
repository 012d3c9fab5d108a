' Shared helpers for the column-detailing code: they look up stories and story groups in the
' global Data_Story_List and Data_Story_Group_List arrays, which are indexed from 1. They also
' build "TẦNG" labels, compute story levels and heights, and place the bars of a column section. A
' story group is an inclusive range A_Story_Start..B_Story_End of story indices, so group lookups,
' labels and levels all reach stories through those two bounds. Bar placement reads the section
' size and bar counts for each column and group from Data_Column_Properties_List. It returns a
' POSITION_INFO in local coordinates centred on the column.
#Region "Imports"
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Reflection

#End Region

Namespace Ve_Cot
Module mdl4

#Region "File Circular_Return_App_Path"
    ''' <summary>
    ''' Returns the folder of the running assembly, adding a trailing backslash if it is missing so
    ''' that callers can append a file name directly.
    ''' </summary>
    Function Return_App_Pathc() As String
        Dim App_Path As String = Reflection.Assembly.GetExecutingAssembly.Location
        App_Path = System.IO.Path.GetDirectoryName(App_Path)
        If Right(App_Path, 1) <> "\" Then App_Path = App_Path & "\"
        Return App_Path
    End Function
#End Region

#Region "Round_10c"
    ''' <summary>
    ''' Rounds to the nearest multiple of 10. Math.Round on a Double rounds half to even, so 125
    ''' gives 120 while 135 gives 140.
    ''' </summary>
    Public Function Round_10c(ByVal A) As Integer
        'làm tròn số đến 10
        Dim B = Math.Round(A / 10, 0)
        B *= 10
        Round_10c = CInt(B)
    End Function
#End Region

#Region "Return_As_by_Fi"
    ''' <summary>
    ''' Cross-section area of a bar of diameter Fi, computed as πFi²/4; Fi = 20 gives about 314.16.
    ''' </summary>
    Public Function Return_As_by_Fi(ByVal Fi As Integer) As Decimal
        Return (CDec(Math.PI * Fi ^ 2 / 4))
    End Function
#End Region

#Region "Return_Story_ID_by_Name"
    ''' <summary>
    ''' Linear search for the first story whose trimmed label equals Story_Name exactly; Story_Name
    ''' itself is not trimmed. If nothing matches it returns 0, because Ket_Qua keeps its default
    ''' value.
    ''' </summary>
    Public Function Return_Story_ID_by_Name(ByVal Story_Name As String) As Integer
        Dim Ket_Qua As Integer
        For vId = 1 To Data_Story_Num
            If Data_Story_List(vId).A_Label.Trim = Story_Name Then
                Ket_Qua = vId
                Exit For
            End If
        Next
        Return Ket_Qua
    End Function
#End Region

    ''' <summary>
    ''' Returns the first group whose inclusive story range contains Story_ID. If no group does, it
    ''' falls back to group 1 rather than 0.
    ''' </summary>
    Public Function Return_Story_Group_ID_by_Story_ID(ByVal Story_ID As Integer) As Integer
        Dim Ket_Qua As Integer = 1
        For vId = 1 To Data_Story_Group_Num
            If Data_Story_Group_List(vId).A_Story_Start <= Story_ID And Data_Story_Group_List(vId).B_Story_End >= Story_ID Then Return vId
        Next
        Return Ket_Qua
    End Function

#Region "Return_Story_Group_Name_by_IDc"
    Public Function Return_Story_Group_Name_by_IDc(ByVal GStory_ID As Integer) As String
        Dim Ket_Qua As String = "TẦNG "
        ' Chooses the label form by the number of stories in the group. One story gives its label,
        ' two give both labels joined by ", ", and three or more give the first and last joined by
        ' "~ ". For example, stories labelled 3 to 5 yield "TẦNG 3~ 5".
        Select Case Data_Story_Group_List(GStory_ID).B_Story_End - Data_Story_Group_List(GStory_ID).A_Story_Start + 1
            Case 1
                Ket_Qua &= Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
            Case 2
                Ket_Qua &= Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & ", " &
                    Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
            Case Else
                Ket_Qua &= Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & "~ " &
                    Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
        End Select
        Return Ket_Qua
    End Function

#End Region

#Region "Return_SNode_Position_by_IDc"

    Public Function Return_SNode_Position_by_IDc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal SNode_ID As Integer) As molSYS_TYPE.POSITION_INFO
        Dim vCol As molSYS_TYPE.DATA_COLUMN_INFO = Data_Column_List(Col_ID)
        Dim Ket_Qua As molSYS_TYPE.POSITION_INFO
        Const Muzz As Integer = 15
        ' Lech_SC is the inset from the section face to the bar line: bv_thep() plus a fixed 15.
        Dim Lech_SC As Decimal = mdl_setup_sxcad.bv_thep() + Muzz       'LS
        If vCol.F_Rectangle Then
            'ta coi tâm cột ở trung tâm được tạo ra của cốt thép
            Dim Cx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
            Dim Cy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
            Dim Column_Cx As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
            Dim Column_Cy As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy

            ' LN_Save and LN_Save_Fake are the left and right x of the bar line; TD_Save and
            ' TD_Save_Fake are its top and bottom y.
            Dim LN_Save As Decimal = -Column_Cx / 2 + Lech_SC
            Dim LN_Save_Fake As Decimal = Column_Cx / 2 - Lech_SC
            Dim TD_Save As Decimal = Column_Cy / 2 - Lech_SC
            Dim TD_Save_Fake As Decimal = -Column_Cy / 2 + Lech_SC

            'Giá trị B là vị trí thực tế của bar
            Dim Delta_B = CDec((LN_Save_Fake - LN_Save) / (Cx - 1)) 'Tính offset Cx của cạnh trên theo phương X
            ' Cx and Cy must be at least 2, since a Cx-1 or Cy-1 of zero makes these Decimal
            ' divisions throw.
            Dim Delta2 = CDec((TD_Save - TD_Save_Fake) / (Cy - 1)) 'Tính offset Cy của cạnh phải theo phương Y

            ' Nodes run clockwise from the top-left corner: top edge left to right, right edge
            ' downward, bottom edge right to left, then left edge upward, for 2Cx+2Cy-4 bars in
            ' all. For example, Cx=Cy=3 on a 300 section with Lech_SC 40 gives corners at ±110 and
            ' spacing 110, so node 2 is (0,110), node 4 (110,0), node 6 (0,-110) and node 8
            ' (-110,0).
            If SNode_ID <= (Cx - 1) Then
                Ket_Qua.A_X = LN_Save + (SNode_ID - 1) * Delta_B '1<=SNode_ID<=Cx-1
                Ket_Qua.B_Y = TD_Save
            ElseIf SNode_ID <= (Cx + Cy - 2) Then
                Ket_Qua.A_X = LN_Save_Fake
                Ket_Qua.B_Y = TD_Save - (SNode_ID - Cx) * Delta2 'Cx<=ID<=Cx+Cy-2
            ElseIf SNode_ID <= (2 * Cx + Cy - 3) Then
                Ket_Qua.A_X = LN_Save_Fake - (SNode_ID - Cx - Cy + 1) * Delta_B 'Cx+Cy-1<=ID<=2*Cx+Cy-3
                Ket_Qua.B_Y = TD_Save_Fake
            Else
                Ket_Qua.A_X = LN_Save
                Ket_Qua.B_Y = TD_Save_Fake + (SNode_ID - 2 * Cx - Cy + 2) * Delta2 'ID>=2*Cx+Cy-2
            End If

        Else
            ' For a circular section, E_nCx is the bar count n and A_Cx the diameter D. Bars lie
            ' on radius 0.5·(D−Lech_SC)−10, with node k at angle k·2π/n counter-clockwise from +X,
            ' so node n lands at angle 0. For example, D=400, Lech_SC=40 and n=8 give radius 170
            ' and place node 2 at about (0,170).
            Dim Bar_numberc As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
            Dim Column_D As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
            Dim Theta As Double = (PI * 2) / Bar_numberc

            Ket_Qua.A_X = (0.5 * (Column_D - Lech_SC) - 10) * Cos(SNode_ID * Theta)
            Ket_Qua.B_Y = (0.5 * (Column_D - Lech_SC) - 10) * Sin(SNode_ID * Theta)
        End If
        Return Ket_Qua
    End Function

#End Region

#Region "Return_Story_Group_Level"
    ''' <summary>
    ''' Returns one Decimal per story of the group, in story index order. With Top_Level False it
    ''' subtracts the story height in mm divided by 1000 from the level, so level 7.2 with height
    ''' 3600 gives 3.6.
    ''' </summary>
    Function Return_Story_Group_Level(ByVal Story_Group_ID As Integer, ByVal Top_Level As Boolean) As ArrayList
        Dim Ket_Qua As New ArrayList
        With Data_Story_Group_List(Story_Group_ID)
            For i = .A_Story_Start To .B_Story_End
                Dim Level As Decimal = Data_Story_List(i).C_Level
                If Top_Level = False Then
                    Level = Data_Story_List(i).C_Level - Data_Story_List(i).B_Height / 1000      'thang mm
                End If
                Ket_Qua.Add(Level)
            Next
        End With
        Return Ket_Qua
    End Function

#End Region

#Region "Return_Story_Group_Label_by_Array"
    ''' <summary>
    ''' No labels gives just "TẦNG ", up to three are joined by ", ", and four or more show only the
    ''' first and last joined by " - ". For example, 1,2,3,4 gives "TẦNG 1 - 4".
    ''' </summary>
    Function Return_Story_Group_Label_by_Array(ByVal Label_Array As ArrayList) As String
        Dim Ket_Qua As String = "TẦNG "
        Select Case CInt(Label_Array.Count)
            Case 0
                Return Ket_Qua
            Case 1
                Dim Label1 As String = Label_Array(0)
                Ket_Qua &= Label1
            Case 2
                Dim Label1 As String = Label_Array(0)
                Dim Label2 As String = Label_Array(1)
                Ket_Qua &= Label1 & ", " & Label2
            Case 3
                Dim Label1 As String = Label_Array(0)
                Dim Label2 As String = Label_Array(1)
                Dim Label3 As String = Label_Array(2)
                Ket_Qua &= Label1 & ", " & Label2 & ", " & Label3
            Case Else
                Dim Label1 As String = Label_Array(0)
                Dim Label2 As String = Label_Array(Label_Array.Count - 1)
                Ket_Qua &= Label1 & " - " & Label2
        End Select
        Return Ket_Qua
    End Function
#End Region

#Region "Return_Story_Group_Tong_Chieu_Cao_Tang_by_ID"
    ''' <summary>
    ''' Sums the height of each group's first story only, for groups 1 through GStory_ID. CInt
    ''' rounds GStory_ID half to even, and a value below 1 returns 0.
    ''' </summary>
    Function Return_Tong_Chieu_Cao_Tang_by_ID(ByVal GStory_ID As Decimal) As Decimal
        Dim Ket_Qua As Decimal = 0
        For i = 1 To CInt(GStory_ID)
            Dim ChieuCao As Decimal = Data_Story_List(Data_Story_Group_List(i).A_Story_Start).B_Height
            Ket_Qua += ChieuCao
        Next
        Return Ket_Qua
    End Function
    ''' <summary>
    ''' Height of the first story of the given group.
    ''' </summary>
    Function Return_Chieu_Cao_Tang_by_ID(ByVal GStory_ID As Decimal) As Decimal
        Return Data_Story_List(Data_Story_Group_List(CInt(GStory_ID)).A_Story_Start).B_Height
    End Function
#End Region


#Region "Doi_Gia_Tric"
    ''' <summary>
    ''' Swaps two values through a temporary; the parameters are untyped, so values of any type are
    ''' accepted.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tric(ByRef Value1, ByRef Value2)
        Dim Value3 = Value1
        Value1 = Value2
        Value2 = Value3
    End Sub

#End Region

End Module
End Namespace
