Module molFunc

    Public Function Round_50(ByVal A) As Integer
        '-----------------------------------------------------
        ' Tröø leân maø vôí chieàu daøi thanh choáng
        '-----------------------------------------------------
        ' Tham bieán ra:            Thoâng soá
        ' Round_50            Chieàu daøi thanh Troø
        '
        '-----------------------------------------------------
        Dim aValue
        ' Math.Round sends halves to the even multiple, so 125 gives 100 and 175 gives 200. A is
        ' untyped, so any numeric argument is accepted through late binding.
        aValue = Math.Round(A / 50, 0)
        aValue = aValue * 50
        ' The floor is applied after rounding, so 60 rounds to 50 and then becomes 150 with the
        ' default SYS_Hoop_Lenght_Min. If the floor is not a multiple of 50, the result is not one
        ' either.
        If aValue < SYS_Hoop_Lenght_Min Then aValue = SYS_Hoop_Lenght_Min
        Return aValue

    End Function
    '=========================================================
    Public Function Round_10(ByVal A) As Integer
        '-----------------------------------------------------
        ' Tröø leân
        '-----------------------------------------------------
        ' Tham bieán ra:               Thoâng soá
        ' Round_10               Vò trí thay ñoåi ñöôïc
        '
        '-----------------------------------------------------
        Dim aValue
        ' Rounds to the nearest multiple of 10 with halves going to even, so 25 gives 20 and 35
        ' gives 40. Unlike Round_50, there is no lower bound.
        aValue = Math.Round(A / 10, 0)
        aValue = aValue * 10
        Return aValue
    End Function
    '=========================================================
    Public Function Round_Hoop(ByVal A) As Integer
        '-----------------------------------------------------
        ' Tröø leân maø vôí chieàu daøi thanh choáng
        '-----------------------------------------------------
        ' Tham bieán ra:            Thoâng soá
        ' Round_Hoop          Chieàu daøi thanh Troø
        '
        '-----------------------------------------------------
        Round_Hoop = A
        ' There is no rounding to a step here, only the floor. The assignment to the Integer
        ' result has already converted A, so 150.5 becomes 150 and 120 becomes 150.
        If Round_Hoop < SYS_Hoop_Lenght_Min Then Round_Hoop = SYS_Hoop_Lenght_Min

    End Function
    '=========================================================
    Public Function Round_10_Lower(ByVal A) As Integer
        '-----------------------------------------------------
        ' Laøm troøn xuoáng chæ soá
        '-----------------------------------------------------
        ' Tham bieán vaøo:            Thoâng soá
        ' A                               Vò trí thay ñoåi
        ' Tham bieán ra:              Thoâng soá
        ' Round_10_Lower              Vò trí thay ñoåi ñöôïc
        '
        '-----------------------------------------------------
        Dim aValue
        ' Int floors toward negative infinity, so 47 gives 40 but -47 gives -50.
        aValue = Int(A / 10)
        aValue = aValue * 10
        Return aValue
    End Function
    '==========================================================
    Public Sub Trao_Doi_Gia_Tri(ByRef A_1, ByRef A_2)
        '----------------------------------------------------
        ' Module naøy thöïc hieän vieäc trao ñoåi giaù trò
        '----------------------------------------------------
        Dim Temp As Object
        ' The Object temporary lets this swap values of any type through the two ByRef arguments.
        Temp = A_1
        A_1 = A_2
        A_2 = Temp
    End Sub
    '================================================================
    Public Function Check_So_Chan(ByVal tValue) As Boolean
        ' Kieåm tra xem coù phaûi laø soá chaün khoâng
        Dim dot As Integer
        ' Kieåm tra soá ñoát phaûi laø soá chaün, ñöôïc laø 2;4;6;8...
        '-----------------------
        Math.DivRem(CInt(tValue), 2, dot)
        ' CInt rounds halves to even before the test, so 2.5 counts as even (2) and 3.5 does too
        ' (4). A negative odd value leaves remainder -1, so -3 is False and -4 is True.
        If dot = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    '================================================================
    Public Function Return_App_Path() As String
        ' Tra veà thö muïc hieän haønh
        Dim aStr As String
        ' This is the folder of the executing assembly. Like the next two helpers, it always ends
        ' in a backslash, so callers can append file names directly.
        aStr = System.Reflection.Assembly.GetExecutingAssembly.Location
        aStr = System.IO.Path.GetDirectoryName(aStr)
        If Right(aStr, 1) <> "\" Then aStr = aStr & "\"
        Return aStr
    End Function
    '================================================================
    Public Function Return_AppData_Path() As String
        ' Tra veà thö muïc APP DATA
        Dim aStr As String
        aStr = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If Right(aStr, 1) <> "\" Then aStr = aStr & "\"
        Return aStr
    End Function
    '================================================================
    Public Function Return_Temp_Path() As String
        '------------------------------------------------
        ' Tra veà thö muïc Temp
        '------------------------------------------------
        Dim aStr As String
        ' GetTempPath already ends in a separator on Windows, and the check leaves such a path
        ' unchanged.
        aStr = System.IO.Path.GetTempPath()
        If Right(aStr, 1) <> "\" Then aStr = aStr & "\"
        Return aStr
    End Function
    '=================================================================
    Public Function Check_Can_Extend_Bottom_LeftNode(ByVal iNode As Integer) As Boolean
        ' Kieåm tra xem 1 node ôû moät ñieåm goái töïa xem coù keùo môû theùp ñöôïc khoâng
        '
        If iNode = 0 Then Return False
        ' iNode = 0 is rejected before any list is read. Support types 3, 5 and 6 never allow
        ' extension.
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_03_WALL2 Then Return False
        '
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then Return False
        '

        ' neáu laø console tö do thì cuõng khoâng neo
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_06_FREE Then
            Return False
        End If

        '
        Dim aInfo_trai As Section_Info
        ' Each comparison below between span iNode and span iNode + 1 returns False on failure.
        ' With SYS_Bar_Ao1 = 25 the first margin is 50: if the right span has D_Dy 0 and B_H 500,
        ' the left D_Dy must be at least -450. The left D_Dy - B_H must not exceed the right one.
        ' The left C_Dx and A_B - C_Dx must each be at least the right ones.
        Dim aInfo_phai As Section_Info
        aInfo_trai = Span_List(iNode).B_Section
        aInfo_phai = Span_List(iNode + 1).B_Section
        '
        If aInfo_trai.D_Dy < aInfo_phai.D_Dy - aInfo_phai.B_H + 2 * SYS_Bar_Ao1 Then Return False

        '
        If aInfo_trai.D_Dy - aInfo_trai.B_H > aInfo_phai.D_Dy - aInfo_phai.B_H Then Return False
        '

        '-Neáu a1 < a2 hoaëc (a1 - b1) < (a2 - b2)
        'thì khoâng kieåm tra ñöôïc
        '
        If aInfo_trai.C_Dx < aInfo_phai.C_Dx Then Return False
        '


        If aInfo_trai.A_B - aInfo_trai.C_Dx < aInfo_phai.A_B - aInfo_phai.C_Dx Then Return False


        Return True
    End Function
    '============================================================================
    Public Function Check_Can_Extend_Bottom_RightNode(ByVal iNode As Integer) As Boolean
        '
        If iNode = Span_Num Then Return False
        ' Rejecting iNode = Span_Num keeps span iNode + 1 within the filled spans.
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_03_WALL2 Then Return False
        '
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then Return False
        '

        ' neáu laø console tö do thì cuõng khoâng neo
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_06_FREE Then
            Return False
        End If

        '
        Dim aInfo_trai As Section_Info
        Dim aInfo_phai As Section_Info
        aInfo_trai = Span_List(iNode).B_Section
        aInfo_phai = Span_List(iNode + 1).B_Section
        '
        If aInfo_trai.D_Dy - aInfo_trai.B_H > aInfo_phai.D_Dy - 2 * SYS_Bar_Ao1 Then Return False
        If aInfo_trai.D_Dy - aInfo_trai.B_H < aInfo_phai.D_Dy - aInfo_phai.B_H Then Return False
        '
        If aInfo_trai.C_Dx > aInfo_phai.C_Dx Then Return False

        ' These tests point the opposite way from the bottom-left check. For the same iNode, both
        ' return True only when D_Dy - B_H, C_Dx and A_B - C_Dx are equal on both sides.
        If aInfo_trai.A_B - aInfo_trai.C_Dx > aInfo_phai.A_B - aInfo_phai.C_Dx Then Return False

        Return True

    End Function
    '============================================================
    Public Function Check_Can_Extend_Top_LeftNode(ByVal iNode As Integer) As Boolean
        '
        If iNode = 0 Then Return False
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_03_WALL2 Then Return False
        '
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then Return False
        '
        ' neáu laø console tö do thì cuõng khoâng neo
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_06_FREE Then
            Return False
        End If

        '
        Dim aInfo_trai As Section_Info
        Dim aInfo_phai As Section_Info
        aInfo_trai = Span_List(iNode).B_Section
        aInfo_phai = Span_List(iNode + 1).B_Section
        '
        If aInfo_trai.D_Dy < aInfo_phai.D_Dy Then Return False
        ' If the right D_Dy is 0, the left D_Dy - B_H must be -50 or lower with SYS_Bar_Ao1 = 25.
        If aInfo_trai.D_Dy - aInfo_trai.B_H > aInfo_phai.D_Dy - 2 * SYS_Bar_Ao1 Then Return False
        '
        If aInfo_trai.C_Dx < aInfo_phai.C_Dx Then Return False

        If aInfo_trai.A_B - aInfo_trai.C_Dx < aInfo_phai.A_B - aInfo_phai.C_Dx Then Return False
        '
        Return True
    End Function
    '================================================================================================
    Public Function Check_Can_Extend_Top_RightNode(ByVal iNode As Integer) As Boolean
        '
        If iNode = Span_Num Then Return False
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_03_WALL2 Then Return False
        '
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then Return False
        '
        ' neáu laø console tö do thì cuõng khoâng neo
        If Support_List(iNode).A_Type = SYS_ID_SUPPORT_TYPE_06_FREE Then
            Return False
        End If

        '
        Dim aInfo_trai As Section_Info
        Dim aInfo_phai As Section_Info
        aInfo_trai = Span_List(iNode).B_Section
        aInfo_phai = Span_List(iNode + 1).B_Section
        ' This is the mirror of the top-left test: the left D_Dy must not exceed the right one.
        ' The next line needs it to be at least the right D_Dy - B_H + 50, for example -450 when
        ' the right span has D_Dy 0 and B_H 500.
        If aInfo_trai.D_Dy > aInfo_phai.D_Dy Then Return False
        If aInfo_trai.D_Dy < aInfo_phai.D_Dy - aInfo_phai.B_H + 2 * SYS_Bar_Ao1 Then Return False
        '
        If aInfo_trai.C_Dx > aInfo_phai.C_Dx Then Return False

        If aInfo_trai.A_B - aInfo_trai.C_Dx > aInfo_phai.A_B - aInfo_phai.C_Dx Then Return False


        '
        Return True
    End Function
    '=============================================================================
    Public Function Check_Lech_Tiet_Dien_Tren(ByVal ID As Integer) As Boolean
        '-------------------------------------------------
        ' Module naøy seõ kieåm tra xem coù bò leäch kích thöôùc
        ' neáu bò leäch thì seõ tach thanh choáng ra
        '-------------------------------------------------
        '
        'A-kieåm tra vaø xöû lyù chia theå tích neáu leäch caïnh treân
        If Span_List(ID).B_Section.A_B <> Span_List(ID + 1).B_Section.A_B Then Return True
        'B-kieåm tra vaø xöû lyù chia theå tích neáu leäch khoaûng caùch cuûa caûnh treân phía trai
        If Span_List(ID).B_Section.C_Dx <> Span_List(ID + 1).B_Section.C_Dx Then Return True
        'C-kieåm tra vaø xöû lyù chia theå tích neáu leäch caûng treân
        If Span_List(ID).B_Section.D_Dy <> Span_List(ID + 1).B_Section.D_Dy Then Return True
        ' This is reached only when A_B, C_Dx and D_Dy match exactly between span ID and ID + 1.
        ' ID + 1 has to be a filled span.
        Return False

    End Function
    '=============================================================================
    Public Function Check_Lech_Tiet_Dien_Duoi(ByVal ID As Integer) As Boolean
        '
        'B-kieåm tra vaø xöû lyù chia theå tích neáu leäch khoaûng caùch cuûa caûnh treân phía trai
        If Span_List(ID).B_Section.C_Dx <> Span_List(ID + 1).B_Section.C_Dx Then Return True
        'C-kieåm tra vaø xöû lyù chia theå tích neáu leäch caûng döôùi
        If Span_List(ID).B_Section.D_Dy - Span_List(ID).B_Section.B_H <> _
            Span_List(ID + 1).B_Section.D_Dy - Span_List(ID + 1).B_Section.B_H Then Return True
        '
        Return False

    End Function
    '=============================================================================
    '    'kieåm tra khi naøo thì coù thanh choáng chuû ñònh
    Public Function Return_Bar_Mid_Typical_Num(ByVal H As Decimal) As Integer
        '-----------------------------------------------------------------------------------------------------
        Dim chongphinhvalue As String


        ' The registry is read on every call. A missing value gives Nothing, which is not "NO", so
        ' the count goes on.
        chongphinhvalue = My.Computer.Registry.GetValue(REGEDIT_MD, "chong_phinh", Nothing)


        'kieåm tra xem trong moâi tröôøng laäp trình ñaõ khai baùo ñoä cao chuaån ñeå xaây döïng hay chöa
        If chongphinhvalue = "NO" Then
            Return 0
        End If
        ' With the default 600, any H up to 600 gives 0 before the loop.
        If H <= SYS_Bar_Typical_Mid_H Then Return 0

        '      * thanh choáng chuû ñònh trong daàm ñöôïc böøng bo ôû caùc khoaûng caùch baèng nhau
        '      * Neáu SYS_Bar_Typical_Mid_A = 40
        '      * thì seõ böøng bo ôû 40;80;120;160;…
        Dim I As Integer
        For I = 1 To 50
            If I * SYS_Bar_Typical_Mid_A < H And (I + 1) * SYS_Bar_Typical_Mid_A >= H Then
                Return I
            End If

        Next I
        ' Reached when H is above 51 * SYS_Bar_Typical_Mid_A (20400 by default) or when the
        ' spacing is zero or negative.
        Return 0
    End Function
    '=============
    Public Function Return_Project_Data_Folder_Name(ByVal File_Name As String) As String
        '----------------------------------------------------------------------
        ' Laáy ra thö muïc döõ lieäu cuûa folder
        '----------------------------------------------------------------------
        ' File_Name               Vò trí thay ñoåi
        ' Return                  laø thö muïc maø döøõ lieäu ñöa vaøo
        '----------------------------------------------------------------------
        Dim aFolder As String = ""
        Dim aFolder_data As String     '     aFolder Laø thö muïc döõ lieäu
        ' A file name with no folder gives an empty directory, which then becomes "\", so
        ' "job.xyz" yields "\job". A root path keeps its single backslash.
        aFolder_data = System.IO.Path.GetDirectoryName(File_Name)
        If Right(aFolder_data, 1) <> "\" Then aFolder_data = aFolder_data & "\"
        ' The result is the file path without its extension and without a trailing backslash, so
        ' C:\Jobs\job.xyz gives C:\Jobs\job and callers add "\" themselves.
        aFolder = aFolder_data & System.IO.Path.GetFileNameWithoutExtension(File_Name)
        '-------------
        ' tra lai
        '-------------
        Return aFolder
    End Function
    '==============    '
    Public Function Return_Project_Plan_Folder_Name(ByVal File_Name As String, ByVal Plan_ID As Integer) As String
        '------------------------------------------------------------
        Dim aFolder As String = ""
        ' B_CODE is appended untrimmed. This only builds the string and creates no folder.
        aFolder = Return_Project_Data_Folder_Name(File_Name) & "\" & Plan_List(Plan_ID).B_CODE
        Return aFolder
    End Function
    '=================================================================
    Public Function Return_Project_Beam_Folder_Name(ByVal File_Name As String, ByVal Plan_ID As Integer, ByVal Beam_ID As Integer) As String
        '----------------------------------------------------------------------------
        ' Laáy veà thö muïc ñeå chöùa caùc döõ lieäu kieåu cho moãi daàm rieâng bieät
        '----------------------------------------------------------------------------
        Dim aFolder As String = ""
        ' The result has the form data folder \ plan B_CODE \ beam B_CODE, with Plan_ID and
        ' Beam_ID used directly as array indexes.
        aFolder = Return_Project_Data_Folder_Name(File_Name) & "\" & Plan_List(Plan_ID).B_CODE _
         & "\" & Plan_Beam_List(Plan_ID, Beam_ID).B_CODE
        '
        Return aFolder
    End Function
    '====================================================================
    Public Sub Relist_Plan_List(ByRef Form1 As frmMain1)
        '
        Dim PlanL As ListBox
        '
        PlanL = Form1.lstPlan
        'xoa het
        PlanL.Items.Clear()
        Dim I As Integer
        Dim N As Integer
        N = Plan_Num
        ' Slot 0 is never listed, so list index k shows Plan_List(k + 1). Clearing first stops
        ' repeated calls from duplicating entries. An A_Label of Nothing throws at Trim.
        For I = 1 To N
            PlanL.Items.Add(Plan_List(I).A_Label.Trim)
        Next I
        '
        PlanL = Nothing
        '
    End Sub
    '=====================================================================
    Public Sub Relist_Beam_List(ByRef Form1 As frmMain1, ByVal Plan_ID As Integer)
        '
        Dim lstBeam As ListBox
        '
        lstBeam = Form1.lstBeam
        ' Xoa het
        lstBeam.Items.Clear()
        Dim I As Integer
        Dim N As Integer
        N = Plan_List(Plan_ID).D_Beam_Num
        '
        For I = 1 To N
            lstBeam.Items.Add(Plan_Beam_List(Plan_ID, I).A_Label.Trim)
        Next I
        '================================================================
        lstBeam = Nothing
        '
    End Sub

End Module
