Module molFunc
    'Thực hiện thay đổi đối tượng trên Form từ tên sang vị trí lựa chọn
    Public Sub Form_Select_Combo_by_Item(ByVal cboCombo As ComboBox, ByVal tItem As String)
        Dim i As Integer
        With cboCombo
            ' The first item equal to tItem is selected. If nothing matches, the current selection
            ' is left as it was.
            For i = 0 To .Items.Count - 1
                If .Items.Item(i) = tItem Then
                    .SelectedIndex = i
                    Exit Sub
                End If
            Next
        End With
    End Sub

    'Thực hiện trao đổi giá trị giữa 2 biến đã cho
    Public Sub Trao_Doi_Gia_Tri(ByRef Value1 As Object, ByRef Value2 As Object)
        Dim tValue As Object
        tValue = Value1
        Value1 = Value2
        Value2 = tValue
    End Sub

    'Thực hiện thay đổi visible các đối tượng khai báo thông tin ô võng trên Form nhập dữ liệu chính
    Public Sub Form_Control_SUB_Type()
        With frmBeam_Full
            If .chkSUB_Type_Beam.Checked = True Then
                .txtSUB_H.Visible = True
                .lblSUB_H.Visible = True
                .grpSUB_Gia_cuong.Visible = True
            Else
                .txtSUB_H.Visible = False
                .lblSUB_H.Visible = False
                .grpSUB_Gia_cuong.Visible = False
            End If
        End With
    End Sub

    'Thực hiện thay đổi visible các đối tượng khai báo thông tin thép đai thường trên Form nhập dữ liệu chính
    Public Sub Form_Control_SUB_Typical_Type()
        With frmBeam_Full
            If .chkSUB_Type_Stirrup.Checked = True Then
                .cboSUB_Bar_Fi.Visible = False
                .lblSUB_BarFi.Visible = False
                .lblSUB_BarNum.Text = "Số lượng đai (mỗi bên)"
            Else
                .cboSUB_Bar_Fi.Visible = True
                .lblSUB_BarFi.Visible = True
                .lblSUB_BarNum.Text = "Số lượng cốt treo"
            End If
        End With
    End Sub

    'Trả về đường dẫn chứa file đang chạy
    Public Function Return_App_Path() As String
        Dim tPath As String
        ' This is the folder of the assembly holding this module, ending in a backslash.
        tPath = System.Reflection.Assembly.GetExecutingAssembly.Location
        tPath = IO.Path.GetDirectoryName(tPath)
        If Right(tPath, 1) <> "\" Then tPath = tPath & "\"
        Return tPath
    End Function

    'Đường dẫn đến thư mục tạm Temp
    Public Function Return_Temp_Path() As String
        Dim tPath As String
        tPath = IO.Path.GetTempPath
        If Right(tPath, 1) <> "\" Then tPath = tPath & "\"
        Return tPath
    End Function

    'Đường dẫn mặc định đến thư mục chứa dữ liệu chương trình
    Public Function Return_Program_Path() As String
        ' This is a fixed folder with no trailing backslash, unlike the other path helpers.
        Return "C:\ObviNix"
    End Function

    'Đường dẫn đến thư mục AppData
    Public Function Return_AppData_Path() As String
        Dim tPath As String
        tPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If Right(tPath, 1) <> "\" Then tPath = tPath & "\"
        Return tPath
    End Function

    'Return Support Name by ID
    Public Function Return_Support_Name_by_ID(ByVal Sup_ID As Integer) As String
        Dim tSup_Name As String = ""
        Select Case Sup_ID
            Case 1 : tSup_Name = "Cột"
            Case 2 : tSup_Name = "Vách"
            Case 3 : tSup_Name = "Vách loại 2"
            Case 4 : tSup_Name = "Dầm đỡ"
            Case 5 : tSup_Name = "Console đỡ dầm"
            Case 6 : tSup_Name = "Console tự do"
            Case 7 : tSup_Name = "Cột tầng mái"
        End Select
        Return tSup_Name
    End Function

    'Return Support ID by Name 
    Public Function Return_Support_ID_by_Name(ByVal Sup_Name As String) As Integer
        ' A name not listed falls out of the Select, and the function returns 0. Names must match
        ' exactly.
        Select Case Sup_Name
            Case "Cột" : Return 1
            Case "Vách" : Return 2
            Case "Vách loại 2" : Return 3
            Case "Dầm đỡ" : Return 4
            Case "Console đỡ dầm" : Return 5
            Case "Console tự do" : Return 6
            Case "Cột tầng mái" : Return 7
        End Select
    End Function

    'Return Combination Name based on the file for Barrier Calculation
    Public Function Return_CONFIG_Bar_Capacity_Name_by_ID(ByVal tBarCap_ID As Integer)
        ' These names must match Return_CONFIG_Bar_Capacity_ID_by_Name character for character,
        ' accents included, so that name and ID convert back and forth. An unknown ID gives an
        ' empty name.
        Dim tBarCap_Name As String = ""
        Select Case tBarCap_ID
            Case 1 : tBarCap_Name = "3 thanh"
            Case 2 : tBarCap_Name = "4 thanh loại 1"
            Case 3 : tBarCap_Name = "4 thanh loại 2"
            Case 4 : tBarCap_Name = "5 thanh loai 1"
            Case 5 : tBarCap_Name = "5 thanh loại 2"
            Case 6 : tBarCap_Name = "6 thanh"
            Case 7 : tBarCap_Name = "7 thanh"
            Case 8 : tBarCap_Name = "9 thanh"
            Case 9 : tBarCap_Name = "10 thanh"
        End Select
        Return tBarCap_Name
    End Function

    'Return Combination ID based on the Name for Barrier Calculation 
    Public Function Return_CONFIG_Bar_Capacity_ID_by_Name(ByVal tBarCap_Name As String)
        ' An unknown name gives 0.
        Dim tBarCap_ID As Integer = 0
        Select Case tBarCap_Name
            Case "3 thanh" : tBarCap_ID = 1
            Case "4 thanh loại 1" : tBarCap_ID = 2
            Case "4 thanh loại 2" : tBarCap_ID = 3
            Case "5 thanh loai 1" : tBarCap_ID = 4
            Case "5 thanh loại 2" : tBarCap_ID = 5
            Case "6 thanh" : tBarCap_ID = 6
            Case "7 thanh" : tBarCap_ID = 7
            Case "9 thanh" : tBarCap_ID = 8
            Case "10 thanh" : tBarCap_ID = 9
        End Select
        Return tBarCap_ID
    End Function

    'Default list of combination for Barrier Calculation
    Public Sub Default_Bar_Capa()
        'Warning!!!! System variable is fixed!!! No Scoping!!!
        Config_Bar_Capacity_List(1).A_B = 150
        Config_Bar_Capacity_List(1).B_Bar_Capacity_Case = 1
        Config_Bar_Capacity_List(2).A_B = 300
        Config_Bar_Capacity_List(2).B_Bar_Capacity_Case = 2
        Config_Bar_Capacity_List(3).A_B = 350
        Config_Bar_Capacity_List(3).B_Bar_Capacity_Case = 3
        Config_Bar_Capacity_List(4).A_B = 400
        Config_Bar_Capacity_List(4).B_Bar_Capacity_Case = 4
        Config_Bar_Capacity_List(5).A_B = 500
        Config_Bar_Capacity_List(5).B_Bar_Capacity_Case = 6
        Config_Bar_Capacity_List(6).A_B = 750
        Config_Bar_Capacity_List(6).B_Bar_Capacity_Case = 7
        Config_Bar_Capacity_List(7).A_B = 800
        Config_Bar_Capacity_List(7).B_Bar_Capacity_Case = 8
    End Sub

    'Return Name of Stirrup Distribution Type based on the ID
    Public Function Return_STI_Distr_Type_Name_by_ID(ByVal Type_ID As Integer) As String
        Dim Type_Name As String = ""
        Select Case Type_ID
            Case 1 : Type_Name = "Đều"
            Case 2 : Type_Name = "1/4"
        End Select
        Return Type_Name
    End Function

    'Return ID of Stirrup Distribution Type based on the Name
    Public Function Return_STI_Distr_Type_ID_by_Name(ByVal Type_Name As String) As Integer
        ' An unknown name returns 0.
        Select Case Type_Name
            Case "Đều" : Return 1
            Case "1/4" : Return 2
        End Select
    End Function

    'Return Name of Stirrup Type based on the ID
    Public Function Return_STI_Type_Name_by_ID(ByVal Type_ID As Integer) As String
        ' An unknown ID gives "Đai Đơn", which agrees with the ID 5 default in
        ' Return_STI_TYPE_ID_by_Name.
        Dim Type_Name As String = "Đai Đơn"
        Select Case Type_ID
            Case 1 : Type_Name = "Đai Kép"
            Case 2 : Type_Name = "Đai Lồng kín"
            Case 3 : Type_Name = "Đai Lồng chữ U"
            Case 4 : Type_Name = "Đai Móc"
            Case 5 : Type_Name = "Đai Đơn"
        End Select
        Return Type_Name
    End Function

    'Return ID of Stirrup Type based on the Name
    Public Function Return_STI_TYPE_ID_by_Name(ByVal Type_Name As String) As Integer
        ' An unknown name gives 5, "Đai Đơn".
        Dim Type_ID As Integer = 5
        Select Case Type_Name
            Case "Đai Kép" : Type_ID = 1
            Case "Đai Lồng kín" : Type_ID = 2
            Case "Đai Lồng chữ U" : Type_ID = 3
            Case "Đai Móc" : Type_ID = 4
            Case "Đai Đơn" : Type_ID = 5
        End Select
        Return Type_ID
    End Function

    'Phương thức: tìm ID mặt phẳng (từ Name)
    Public Function Return_Plan_ID_from_Name(ByVal Plan_Name As String) As Integer
        Dim tID As Integer
        For tID = 1 To Plan_Num
            ' The stored label is trimmed but Plan_Name is not. The first matching plan wins, and
            ' no match returns 0.
            If Plan_List(tID).A_Label.Trim = Plan_Name Then Return tID
        Next
    End Function

    'Phương thức: tìm ID dầm (từ Name) trong Mặt phẳng đã biết
    Public Function Return_Beam_ID_from_Name(ByVal Plan_ID As Integer, _
        ByVal Beam_Name As String) As Integer
        Dim tID As Integer
        For tID = 1 To Plan_List(Plan_ID).D_Beam_Num
            ' Both sides are trimmed. The first match wins, and no match returns 0.
            If Plan_Beam_List(Plan_ID, tID).A_Label.Trim = Beam_Name.Trim Then Return tID
        Next
    End Function

    'Kiểm tra giá trị không thỏa mãn khi lưu dữ liệu
    Public Sub Check_Save_False(ByRef Check_Done As Boolean)
        ' The checks run in a fixed order, and the first failure stops the rest. Each exit path
        ' sets Check_Done, so callers must save only when it comes back True. When Span_Num is 0,
        ' both bar checks pass.
        Dim tSpan As Integer
        Dim i As Integer
        Dim Check_Error As Boolean
        'Không khai báo thép chính lớp dưới
        Check_Error = False
        For tSpan = 1 To Span_Num
            For i = 1 To Bar_Main_Bottom_Num
                ' A span tSpan runs from node tSpan-1 to node tSpan. A bar covers it when D_SNode
                ' <= tSpan-1 < E_ENode; for example, a bar from node 0 to node 2 covers spans 1
                ' and 2.
                If tSpan - 1 >= Bar_Main_Bottom_List(i).D_SNode And _
                    tSpan - 1 < Bar_Main_Bottom_List(i).E_ENode Then Exit For
            Next
            ' If no bar covers the span, the inner loop ends with i = Bar_Main_Bottom_Num + 1.
            ' With no bottom bars at all, i is 1 and every span fails.
            If i > Bar_Main_Bottom_Num Then Check_Error = True
        Next
        If Check_Error Then
            MsgBox("Bạn cần khai báo đầy đủ thép chính lớp dưới (Main Bottom Bar) trước!",
            MsgBoxStyle.Critical, "Thông báo!")
            frmBeam_Full.tabMain.SelectedIndex = 3
            Check_Done = False
            Exit Sub
        End If
        'Không khai báo thép chính lớp trên
        Check_Error = False
        For tSpan = 1 To Span_Num
            For i = 1 To Bar_Main_Top_Num
                If tSpan - 1 >= Bar_Main_Top_List(i).D_SNode And _
                    tSpan - 1 < Bar_Main_Top_List(i).E_ENode Then Exit For
            Next
            ' Same coverage rule as the bottom bars. It runs only after every span has a bottom
            ' bar.
            If i > Bar_Main_Top_Num Then Check_Error = True
        Next
        If Check_Error Then
            MsgBox("Bạn cần khai báo đầy đủ thép chính lớp trên (Main Top Bar) trước!",
            MsgBoxStyle.Critical, "Thông báo!")
            frmBeam_Full.tabMain.SelectedIndex = 5
            Check_Done = False
            Exit Sub
        End If
        'Không khai Name
        If frmBeam_Full.txtGEI_Name.Text = "" Then
            MsgBox("Bạn chưa khai báo tên Dầm!",
            MsgBoxStyle.Critical, "Thông báo!")
            frmBeam_Full.tabMain.SelectedIndex = 9
            frmBeam_Full.txtGEI_Name.Focus()
            Check_Done = False
            Exit Sub
        End If
        'Sai số lượng
        If Val(frmBeam_Full.txtGEI_Quantity.Text) <= 0 Then
            MsgBox("Số lượng Dầm chưa hợp lệ!",
            MsgBoxStyle.Critical, "Thông báo!")
            frmBeam_Full.tabMain.SelectedIndex = 9
            frmBeam_Full.txtGEI_Quantity.Focus()
            Check_Done = False
            Exit Sub
        End If
        'Tất cả đều tốt
        Check_Done = True
    End Sub

    ' Phương thức: Hiển thị lại danh sách các Mặt phẳng
    Public Sub Relist_Plan_List()
        With frmMain.cboPlan
            .Items.Clear()
            For i = 1 To Plan_Num
                .Items.Add(Plan_List(i).A_Label.Trim)
            Next
            ' Setting SelectedIndex on an empty list would throw, so the first plan is selected
            ' only when there is one.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub

    'Phương thức: Hiển thị lại danh sách các Mặt phẳng trên Data Grid
    Public Sub Relist_Plan_Data()
        With frmMain_Plan.Data1
            .Rows.Clear()
            .RowCount = Plan_Num
            For i = 1 To Plan_Num
                ' Grid rows start at 0 and plan IDs at 1, so row i-1 shows plan i and column 0
                ' shows its ID.
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Plan_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Plan_List(i).C_Level
            Next
            .ClearSelection()
        End With
    End Sub

    'Phương thức: Hiển thị lại danh sách các Dầm đã chọn
    Public Sub Relist_Beam_List(ByVal Plan_ID As Integer)
        With frmMain.lstBeam
            Dim tCode As String
            Dim tBeam_Name As String
            .Items.Clear()
            For i = 1 To Plan_List(Plan_ID).D_Beam_Num
                tCode = "Dầm "
                If Plan_Beam_List(Plan_ID, i).F_Full_Beam = False Then
                    tCode = "Dầm "
                End If
                tBeam_Name = tCode & Plan_Beam_List(Plan_ID, i).A_Label.Trim
                .Items.Add(tBeam_Name)
            Next
        End With
    End Sub

    'Copy data on Plan System (From - To)
    Public Sub Plan_Copy_To(ByVal From_ID As Integer, ByVal To_ID As Integer)
        Dim i As Integer
        Plan_List(To_ID) = Plan_List(From_ID)
        ' D_Beam_Num has already been copied, so the loop uses the source's beam count. Target
        ' beams beyond that count keep their old entries.
        For i = 1 To Plan_List(To_ID).D_Beam_Num
            Plan_Beam_List(To_ID, i) = Plan_Beam_List(From_ID, i)
        Next
    End Sub

    'Phuong thuc: tra ve ten thu muc chua du lieu cua du an 
    Public Function Return_Project_Data_Folder_Name(ByVal File_Name As String) As String
        Dim tPath As String
        tPath = System.IO.Path.GetDirectoryName(File_Name)
        ' GetDirectoryName returns a drive root with its backslash already on it, so one is added
        ' only when missing. For example, "X\Proj.dat" gives "X\Proj". The result has no trailing
        ' separator, so the plan and beam helpers add "\" themselves.
        If Right(tPath, 1) <> "\" Then tPath = tPath & "\"
        Return tPath & System.IO.Path.GetFileNameWithoutExtension(File_Name)
    End Function

    'Phương thức: trả về tên thư mục chứa Mặt phẳng
    Public Function Return_Project_Plan_Folder_Name(ByVal File_Name As String, _
        ByVal Plan_ID As Integer) As String
        Return Return_Project_Data_Folder_Name(File_Name) & "\" & Plan_List(Plan_ID).B_CODE
    End Function

    'Phương thức: trả về tên thư mục chứa Dầm
    Public Function Return_Project_Beam_Folder_Name(ByVal File_Name As String, _
        ByVal Plan_ID As Integer, ByVal Beam_ID As Integer) As String
        Return Return_Project_Data_Folder_Name(File_Name) & "\" & Plan_List(Plan_ID).B_CODE & _
            "\" & Plan_Beam_List(Plan_ID, Beam_ID).B_CODE
    End Function

    'Phương thức: trả về tên thư mục chứa Dầm
    'Trường hợp ở chế độ Import
    Public Function Return_Project_Beam_Folder_Name_by_Import(ByVal File_Name As String, _
        ByVal Plan_ID As Integer, ByVal Beam_ID As Integer) As String
        ' This is the same layout as Return_Project_Beam_Folder_Name, but it reads the Import
        ' lists, so Plan_ID and Beam_ID refer to those.
        Return Return_Project_Data_Folder_Name(File_Name) & "\" & Import_Plan_List(Plan_ID).B_CODE & _
            "\" & Import_Plan_Beam_List(Plan_ID, Beam_ID).B_CODE
    End Function
End Module
