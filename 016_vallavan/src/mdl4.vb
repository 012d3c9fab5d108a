' Shared helpers for the column-design program. They resolve the application folder and look up
' stories and story groups by name or position in the global arrays filled when a project is
' opened. They also build display labels. From one column's bar settings in one story group, they
' total the longitudinal bar count and area and place each perimeter bar in the section. Small
' numeric helpers cover even testing, rounding to tens, a circle's area and swapping two values.
Imports Microsoft.VisualBasic.FileIO.FileSystem

Module mdl4

    Public Function Return_App_Pathc() As String
        Dim Return_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Return_Path = System.IO.Path.GetDirectoryName(Return_Path)
        ' The trailing backslash lets callers append a relative path such as "Data\ccd1.arx"
        ' directly.
        If Not Microsoft.VisualBasic.Right(Return_Path, 1) = "\" Then
            Return_Path = Return_Path & "\"
        End If
        Return Return_Path
    End Function

    Public Function NUMBER_Check_So_Chan(ByVal A As Integer) As Boolean
        Dim B As Integer
        ' DivRem gives the remainder in B. Any even value, including 0 and negatives, leaves 0,
        ' while odd negatives leave -1 and so also return False.
        Dim C As Integer = Math.DivRem(A, 2, B)
        If B = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Làm tròn 10 (nhằm bỏ số lẻ)
    Public Function Round_10c(ByVal A) As Integer
        ' Math.Round rounds a midpoint to the even neighbour: 127 gives 12.7, then 13, then 130,
        ' while 25 gives 2.5, then 2, then 20.
        Dim X = Math.Round(A / 10, 0)
        X = X * 10
        Return X
    End Function

    ' Lấy diện tích thép theo Fi 
    Public Function Return_As_by_Fi(ByVal Fi As Integer) As Decimal
        ' This is the area of a circle of diameter Fi: 20 gives about 314.16.
        Return Math.PI * Fi ^ 2 / 4
    End Function

    'Lấy ra tầng có số liệu
    Public Function Return_Story_ID_by_Name(ByVal Story_Name As String) As Integer
        For i = 1 To Data_Story_Num
            ' The search is linear from index 1 and compares trimmed labels exactly. If no story
            ' matches, the function returns 0.
            If Data_Story_List(i).A_Label.Trim = Story_Name Then Return i
        Next
    End Function

    'Lấy ra tầng có số liệu
    Public Function Return_Story_Group_ID_by_Story_Name(ByVal Story_Name As String) As Integer
        Dim Story_ID As Integer = Return_Story_ID_by_Name(Story_Name)
        'Tìm xem nó thuộc nhóm nào
        For i = 1 To Data_Story_Group_Num
            ' The first group whose start-to-end range contains the story wins. With no match,
            ' including an unknown name that gave story 0, the result is 0.
            If Data_Story_Group_List(i).A_Story_Start <= Story_ID And Data_Story_Group_List(i).B_Story_End >= Story_ID Then Return i
        Next
    End Function

    Public Function Return_Story_Group_ID_by_Story_ID(ByVal Story_ID As Integer) As Integer
        'Story_ID Là vị trí tầng
        'Tìm xem nó thuộc nhóm nào
        Dim GStory_ID As Integer = 1
        For i = 1 To Data_Story_Group_Num
            If Data_Story_Group_List(i).A_Story_Start <= Story_ID And Data_Story_Group_List(i).B_Story_End >= Story_ID Then Return i
        Next
        ' Unlike the name-based lookup, a story outside every group falls back to group 1.
        Return GStory_ID
    End Function

    ' Lấy tên nhóm tầng
    Public Function Return_Story_Group_Name_by_ID(ByVal GStory_ID As Integer) As String
        Dim Story_Group_Name = "TẦNG "
        ' The number of stories in the group picks the label form: one label, two labels joined by
        ' a comma, or first and last joined by a tilde.
        Select Case Data_Story_Group_List(GStory_ID).B_Story_End - Data_Story_Group_List(GStory_ID).A_Story_Start + 1
            Case 1
                Story_Group_Name = Story_Group_Name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
            Case 2
                Story_Group_Name = Story_Group_Name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & ", " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
            Case Else
                Story_Group_Name = Story_Group_Name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & "~ " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
        End Select
        Return Story_Group_Name
    End Function

    Public Function Return_Tong_Hop_So_Luong_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As String
        Dim Chuoi = ""
        With Data_Column_Properties_List(Col_ID, GStory_ID)
            Select Case .C_Bar.A_Kieu_Bo_Tri
                Case 1
                    ' Bars sit on the section perimeter, so corners are counted once: nCx 3 and
                    ' nCy 4 give 2·3+2·4−4 = 10 bars.
                    Dim Tong_So_Thep_Dai As Integer = 2 * .C_Bar.E_nCx + 2 * .C_Bar.F_nCy - 4
                    ' This is half the perimeter count, 5 for the same example. With a sub
                    ' diameter, half the bars use each diameter, giving "5Ø20 + 5Ø16".
                    Dim Tong_So_Thep_Vai As Integer = .C_Bar.E_nCx + .C_Bar.F_nCy - 2
                    If .C_Bar.D_Fi_Use_Sub = False Then
                        Chuoi = Tong_So_Thep_Dai & "Ø" & .C_Bar.B_Fi_Main
                    Else
                        Chuoi = Tong_So_Thep_Vai & "Ø" & .C_Bar.B_Fi_Main & " + " & Tong_So_Thep_Vai & "Ø" & .C_Bar.C_Fi_Sub
                    End If
            End Select
        End With
        Return Chuoi
    End Function

    Public Function Return_Tong_Hop_Dien_Tich_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Decimal
        Dim As_Buff As Decimal
        With Data_Column_Properties_List(Col_ID, GStory_ID)
            Select Case .C_Bar.A_Kieu_Bo_Tri
                Case 1
                    Dim Tong_So_Thep_Dai As Integer = 2 * .C_Bar.E_nCx + 2 * .C_Bar.F_nCy - 4
                    Dim Tong_So_Thep_Vai As Integer = .C_Bar.E_nCx + .C_Bar.F_nCy - 2
                    If .C_Bar.D_Fi_Use_Sub = False Then
                        ' The bar count times one bar's area is divided by 100: 10 bars of Fi 20
                        ' give 10·314.16/100 ≈ 31.42. Layout types other than 1 return 0.
                        As_Buff = Tong_So_Thep_Dai * Return_As_by_Fi(.C_Bar.B_Fi_Main) / 100
                    Else
                        As_Buff = Tong_So_Thep_Vai * Return_As_by_Fi(.C_Bar.B_Fi_Main) / 100 + Tong_So_Thep_Vai * Return_As_by_Fi(.C_Bar.C_Fi_Sub) / 100
                    End If
            End Select
        End With
        Return As_Buff
    End Function

    'Trả về vị trí thép bố trí
    Public Function Return_SNode_Position_by_ID(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal SNode_ID As Integer) As POSITION_INFO
        Dim N_BX As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim N_BY As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim B_Section_CX As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
        Dim B_Section_CY As Decimal = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy
        Dim B_Section_Ao As New Decimal(SYS_DESIGN_Bar_Ao)
        Dim X1 As Decimal = (-B_Section_CX / 2) + B_Section_Ao
        Dim X2 As Decimal = (B_Section_CX / 2) - B_Section_Ao
        Dim Y1 As Decimal = (B_Section_CY / 2) - B_Section_Ao
        Dim Y2 As Decimal = (-B_Section_CY / 2) + B_Section_Ao
        ' Both counts must be at least 2, since the spacing divides by the count minus one.
        Dim dXc As Decimal = (X2 - X1) / (N_BX - 1)
        Dim dYc As Decimal = (Y1 - Y2) / (N_BY - 1)
        Dim P As POSITION_INFO
        ' Nodes run clockwise from the top-left corner. Take Cx = Cy = 400, Ao = 50 and 3 bars
        ' each way: spacing is 150, and nodes 1 and 2 sit on the top edge at (−150,150) and
        ' (0,150).
        If SNode_ID <= N_BX - 1 Then
            P.A_X = X1 + (SNode_ID - 1) * (dXc)
            P.B_Y = Y1
        Else
            ' The right edge runs downward from the top-right corner: nodes 3 and 4 give (150,150)
            ' and (150,0).
            If SNode_ID <= N_BX + N_BY - 2 Then
                P.A_X = X2
                P.B_Y = Y1 - (SNode_ID - N_BX) * (dYc)
            Else
                ' The bottom edge runs leftward from the bottom-right corner: nodes 5 and 6 give
                ' (150,−150) and (0,−150).
                If SNode_ID <= 2 * N_BX + N_BY - 3 Then
                    P.A_X = X2 - (SNode_ID - N_BX - N_BY + 1) * (dXc)
                    P.B_Y = Y2
                Else
                    ' The left edge runs upward from the bottom-left corner: nodes 7 and 8 give
                    ' (−150,−150) and (−150,0), closing all 8 perimeter bars.
                    P.A_X = X1
                    P.B_Y = Y2 + (SNode_ID - 2 * N_BX - N_BY + 2) * (dYc)
                End If
            End If
        End If
        Return P
    End Function

    ' Lấy Cao độ các tầng trong nhóm tầng
    Public Function Return_Story_Group_Level(ByVal Story_Group_ID As Integer, ByVal Top_Level As Boolean) As ArrayList
        Dim List_Level As New ArrayList
        With Data_Story_Group_List(Story_Group_ID)
            Dim Start_ID As Integer = .A_Story_Start
            Dim End_ID As Integer = .B_Story_End
            For i = Start_ID To End_ID
                Dim Level As Decimal = Data_Story_List(i).C_Level
                If Top_Level = False Then
                    ' The bottom level is the story level minus its height divided by 1000: a
                    ' level of 7.2 and a height of 3600 give 3.6.
                    Level = Data_Story_List(i).C_Level - Data_Story_List(i).B_Height / 1000
                End If
                List_Level.Add(Level)
            Next
        End With
        Return List_Level
    End Function
    Public Function Return_Story_Group_Label_by_Array(ByVal Label_Array As ArrayList) As String
        Dim Story_Group_Label As String = "TẦNG "
        ' An empty list gives just the prefix. Up to three labels are comma-joined, and four or
        ' more show only the first and last, joined by " - ".
        Select Case Label_Array.Count
            Case 0
                Return Story_Group_Label
            Case 1
                Story_Group_Label = Story_Group_Label & CStr(Label_Array(0))
            Case 2
                Story_Group_Label &= CStr(Label_Array(0)) & ", " & CStr(Label_Array(1))
            Case 3
                Story_Group_Label &= CStr(Label_Array(0)) & ", " & CStr(Label_Array(1)) & ", " & CStr(Label_Array(2))
            Case Else
                Story_Group_Label &= CStr(Label_Array(0)) & " - " & CStr(Label_Array(Label_Array.Count - 1))
        End Select
        Return Story_Group_Label
    End Function
    ' Kiểm tra xem Nhóm tầng đó có 2 nhóm thép tách biệt không
    Public Function CHECK_Tiet_Dien_Can_2_Nhom_Thep(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Boolean
        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            ' A single bar group is enough only when both counts are 4 or less; 5 along either
            ' axis returns True.
            If .E_nCx <= 4 And .F_nCy <= 4 Then Return False
            Return True
        End With
    End Function

    ' Lấy Tổng chiều cao tầng tới chỉ số (ID) 
    Public Function Return_Tong_Chieu_Cao_Tang_by_ID(ByVal GStory_ID As Decimal) As Decimal
        Dim Tong_Cao As Decimal = 0
        ' The ID is converted with CInt. Each group adds the height of its first story only, so
        ' the total counts one height per group, not every story.
        For i = 1 To CInt(GStory_ID)
            Dim Chieu_Cao_Tang As Decimal = Data_Story_List(Data_Story_Group_List(i).A_Story_Start).B_Height
            Tong_Cao = Tong_Cao + Chieu_Cao_Tang
        Next
        Return Tong_Cao
    End Function

    ' Lấy chiều cao tầng theo chỉ số (ID)
    Public Function Return_Chieu_Cao_Tang_by_ID(ByVal GStory_ID As Decimal) As Decimal
        ' A group's height is taken from its first story.
        Return Data_Story_List(Data_Story_Group_List(CInt(GStory_ID)).A_Story_Start).B_Height
    End Function


    ''' <summary>
    ''' Both arguments are passed ByRef, so the caller's two variables swap values.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tric(ByRef Value1 As Object, ByRef Value2 As Object)
        Dim Buf = Value1
        Value1 = Value2
        Value2 = Buf
    End Sub

End Module
