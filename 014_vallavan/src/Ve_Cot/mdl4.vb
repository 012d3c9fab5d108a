' Helpers that read the shared story, story-group and column tables, which are indexed from 1, and
' turn them into IDs, labels, levels, heights and bar positions for drawing columns. A story name
' leads to a story ID, a story ID leads to its group, and a group ID gives that group's label,
' levels and height. Column and group IDs together select the section and bar counts that fix
' where each bar node sits. Two small helpers round to tens and give the area of one bar, and one
' swaps two values.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Ve_Cot
Module mdl4

    '-------------------------------------------------------------
    Public Function Return_App_Pathc() As String
        'Return current app path
        'UPDATE 250101

        Dim sPathName As String
        sPathName = System.Reflection.Assembly.GetExecutingAssembly.Location
        sPathName = System.IO.Path.GetDirectoryName(sPathName)   'Bo ten file de lay Directory
        ' The trailing backslash lets callers append a file name directly.
        If Right(sPathName, 1) <> "\" Then sPathName = sPathName & "\"
        Return sPathName
    End Function
    '-------------------------------------------------------------
    Public Function Round_10c(A As Object) As Integer
        'Cong thuc lam tron den 10 du - gan cho man hinh giao dien
        'UPDATE 180302
        Dim B As Object
        ' Math.Round rounds halves to even by default, so 123 gives 120, 125 gives 120 and 135
        ' gives 140.
        B = Math.Round(A / 10, 0) * 10
        Return B
    End Function
    '-------------------------------------------------------------
    Public Function Return_As_by_Fi(Fi As Integer) As Decimal
        'Tra ve dien tich
        Dim As1 As Decimal
        ' The area of one circular bar of diameter Fi, in the square of Fi's unit, so Fi = 20
        ' gives about 314.16.
        As1 = Math.PI * (Fi ^ 2) / 4 'dien tich 1 cay As
        Return As1
    End Function
    '-------------------------------------------------------------
    Public Function Return_Story_ID_by_Name(Story_Name As String) As Integer
        Dim i As Integer
        ' Only the stored label is trimmed and the match is case-sensitive. When no story matches,
        ' the function ends without Return and yields 0.
        For i = 1 To Data_Story_Num
            If Data_Story_List(i).A_Label.Trim = Story_Name Then
                Return i
            End If
        Next
    End Function
    '-------------------------------------------------------------
    Public Function Return_Story_Group_ID_by_Story_ID(Story_ID As Integer) As Integer
        'Xac dinh tang nhom theo chi so tang
        Dim i As Integer
        Dim Default_ID As Integer = 1

        ' Group ranges include both ends, the first group containing the story wins, and an
        ' unmatched story falls back to group 1.
        For i = 1 To Data_Story_Group_Num
            If Data_Story_Group_List(i).A_Story_Start <= Story_ID And Data_Story_Group_List(i).B_Story_End >= Story_ID Then
                Return i
            End If
        Next

        Return Default_ID
    End Function
    '-------------------------------------------------------------
    Public Function Return_Story_Group_Name_by_IDc(GStory_ID As Integer) As String
        Dim So_Tang As Integer
        Dim sStr As String

        sStr = "TẦNG "
        ' A group from story 3 to story 5 counts 3 stories and takes the Case Else branch, giving
        ' "TẦNG <label 3>~ <label 5>".
        So_Tang = Data_Story_Group_List(GStory_ID).B_Story_End - Data_Story_Group_List(GStory_ID).A_Story_Start + 1
        Select Case So_Tang
        Case 1
            sStr = sStr & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
        Case 2
            sStr = sStr & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
            sStr = sStr & ", " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
        Case Else
            sStr = sStr & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
            sStr = sStr & "~ " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
        End Select
        Return sStr
    End Function
    '-------------------------------------------------------------
    Public Function Return_SNode_Position_by_IDc(Col_ID As Integer, GStory_ID As Integer, SNode_ID As Integer) As POSITION_INFO
        Dim F_Rec As Boolean
        Dim nCx, nCy As Integer
        Dim Cx, Cy As Decimal
        Dim Bar_d As Decimal 'duong kinh thep
        Dim d As Double

        Dim Vitri_X1 As Decimal
        Dim Vitri_X3 As Decimal
        Dim Vitri_Y1 As Decimal
        Dim Vitri_Y3 As Decimal

        Dim Sub_Dis_X, Sub_Dis_Y As Decimal
        Dim Sub_Tai_Left, Sub_Tai_Right As Decimal

        Dim C_Info As DATA_COLUMN_INFO
        Dim Vi_Tri As POSITION_INFO

        C_Info = Data_Column_List(Col_ID)
        F_Rec = C_Info.F_Rectangle
        Bar_d = SYS_DESIGN_Bar_Ao
        ' In a rectangular section, bars are set Bar_d inside each face, about a centre at the
        ' origin with Y up. nCx and nCy must each be at least 2, because a count of 1 makes the
        ' Decimal division by zero throw.
        If F_Rec Then
            nCx = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
            nCy = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
            Cx = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
            Cy = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy
            Vitri_X1 = -Cx / 2 + Bar_d
            Vitri_X3 = Cx / 2 - Bar_d
            Vitri_Y1 = Cy / 2 - Bar_d
            Vitri_Y3 = -Cy / 2 + Bar_d
            Sub_Tai_Left = Vitri_X1
            Sub_Tai_Right = Vitri_X3
            Sub_Dis_X = (Sub_Tai_Right - Sub_Tai_Left) / (nCx - 1)
            Sub_Dis_Y = (Vitri_Y1 - Vitri_Y3) / (nCy - 1)

            ' Nodes run clockwise from the top-left corner along the top, right, bottom and left
            ' edges, and each edge begins at its corner. With nCx = nCy = 3, Cx = Cy = 400 and
            ' Bar_d = 50, nodes 1 to 8 fall at (-150,150), (0,150), (150,150), (150,0),
            ' (150,-150), (0,-150), (-150,-150) and (-150,0).
            If SNode_ID <= nCx - 1 Then
                Vi_Tri.A_X = Sub_Tai_Left + (SNode_ID - 1) * Sub_Dis_X
                Vi_Tri.B_Y = Vitri_Y1
            ElseIf SNode_ID <= (nCx + nCy - 2) Then
                Vi_Tri.A_X = Sub_Tai_Right
                Vi_Tri.B_Y = Vitri_Y1 - (SNode_ID - nCx) * Sub_Dis_Y
            ElseIf SNode_ID <= (2 * nCx + nCy - 3) Then
                Vi_Tri.A_X = Sub_Tai_Right - (SNode_ID - nCx - nCy + 1) * Sub_Dis_X
                Vi_Tri.B_Y = Vitri_Y3
            Else
                Vi_Tri.A_X = Sub_Tai_Left
                Vi_Tri.B_Y = Vitri_Y3 + (SNode_ID - 2 * nCx - nCy + 2) * Sub_Dis_Y
            End If
        Else 'cot tron
            ' Lấy vị trí nốt theo chu vi
            ' 1- Lay parameters
            nCx = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
            Cx = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx

            ' VỊ trí nốt thép theo đường tròn
            ' 1. Xac đinh đường kinh
            d = 0.5 * (Cx - Bar_d)
            ' 2 Tính loại gok giữa 2 bar node
            Dim angle As Double
            angle = 6.283185307179586 / nCx
            ' Node k lies at k times 2π/nCx counterclockwise from +X, so node 0 and node nCx
            ' coincide. With nCx = 8, node 2 falls at about (0,215).
            Vi_Tri.A_X = (d - 10) * Math.Cos(SNode_ID * angle)
            Vi_Tri.B_Y = (d - 10) * Math.Sin(SNode_ID * angle)

            ' Vị trí của nốt bắt đầu từ  0

        End If
        Return Vi_Tri
    End Function
    '-------------------------------------------------------------
    Public Function Return_Story_Group_Level(Story_Group_ID As Integer, Top_Level As Boolean) As ArrayList
        'Tra ve mang tung cao do cua nhom tang
        Dim Story_Group As DATA_STORY_GROUP_INFO
        Dim Arr_Level As New ArrayList

        Dim i As Integer
        Dim Start_ID, End_ID As Integer

        Story_Group = Data_Story_Group_List(Story_Group_ID)
        Start_ID = Story_Group.A_Story_Start
        End_ID = Story_Group.B_Story_End
        ' Each story from group start to end adds one entry, in order, and entries are Decimal
        ' values.
        For i = Start_ID To End_ID
            'Tra ve cao do theo
            Dim iL As Decimal
            iL = Data_Story_List(i).C_Level
            If Not Top_Level Then
                ' B_Height is divided by 1000 before it is subtracted from C_Level, so a story
                ' with level 7.2 and height 3600 gives a bottom level of 3.6.
                iL = Data_Story_List(i).C_Level - Data_Story_List(i).B_Height / 1000
            End If
            Arr_Level.Add(iL)   'Luu tri vao mang
        Next
        Return Arr_Level
    End Function
    '-------------------------------------------------------------
    Public Function Return_Story_Group_Label_by_Array(Label_Array As ArrayList) As String
        Dim Array_Count As Integer
        Dim sRes As String

        sRes = "TẦNG "
        Array_Count = Label_Array.Count
        ' An empty list returns just the prefix. Four or more labels show only the first and last,
        ' joined by " - ".
        If Array_Count = 0 Then
            Return sRes
        End If

        Select Case Array_Count
        Case 1 'tầng 1 
            Dim L1 As String
            L1 = Label_Array(0)
            sRes = sRes & L1
        Case 2 'tầng 1, tầng 2 
            Dim L1, L2 As String
            L1 = Label_Array(0)
            L2 = Label_Array(1)
            sRes = sRes & L1 & ", " & L2
        Case 3 'tầng 1, tầng 2, tầng 3
            Dim L1, L2, L3 As String
            L1 = Label_Array(0)
            L2 = Label_Array(1)
            L3 = Label_Array(2)
            sRes = sRes & L1 & ", " & L2 & ", " & L3
        Case Else 'tầng 1 - tầng n
            Dim L1, Ln_1 As String
            L1 = Label_Array(0)
            Ln_1 = Label_Array(Array_Count - 1)
            sRes = sRes & L1 & " - " & Ln_1
        End Select
        Return sRes
    End Function
    '-------------------------------------------------------------
    Public Function Return_Tong_Chieu_Cao_Tang_by_ID(GStory_ID As Decimal) As Decimal
        'UPDATE 180114
        'Trả về tổng chiều cao đến tầng
        Dim i As Integer
        Dim iH, SumH As Decimal
        Dim Story_ID As Integer
        SumH = 0
        ' Only the first story of each group from 1 to GStory_ID is counted. If group 1 starts
        ' with a 3300 story and group 2 with a 3600 story, the total for GStory_ID = 2 is 6900.
        For i = 1 To GStory_ID
            Story_ID = Data_Story_Group_List(i).A_Story_Start
            iH = Data_Story_List(Story_ID).B_Height
            SumH = SumH + iH
        Next
        Return SumH
    End Function
    '-------------------------------------------------------------
    Public Function Return_Chieu_Cao_Tang_by_ID(GStory_ID As Decimal) As Decimal
        Dim Story_ID As Integer
        ' The group's height is taken from its first story alone.
        Story_ID = Data_Story_Group_List(GStory_ID).A_Story_Start
        Return Data_Story_List(Story_ID).B_Height
    End Function
    '-------------------------------------------------------------
    Public Sub Trao_Doi_Gia_Tric(ByRef Value1 As Object, ByRef Value2 As Object)
        Dim Gtri As Object

        ' Both arguments are ByRef, so the caller's two variables swap through the Object
        ' temporary.
        Gtri = Value1
        Value1 = Value2
        Value2 = Gtri
    End Sub
    '-------------------------------------------------------------
End Module
End Namespace
