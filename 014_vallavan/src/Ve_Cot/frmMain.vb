' Main window of a concrete column design tool. It keeps the project's stories and columns in
' shared Data_* arrays and SYS_* selection fields, and turns clicks on the drawn model, the column
' list and the buttons into edits of those arrays through dialog instances that are created once
' and reused. Each edit path makes its change (through a dialog, SwapColumn or a count change) and
' then calls Draw_General_Model and Relist_Column_List to redraw the model and rebuild lstColumn.
' Column IDs are 1-based while lstColumn indexes are 0-based, so handlers convert with
' SelectedIndex + 1. The form also registers a file extension with the shell, can be dragged by a
' panel, and returns DialogResult OK when the user asks for a drawing.
Namespace Ve_Cot
Public Class frmMain

    ''' <summary>
    ''' The dialog forms are built once with this form and reused on every opening, so their
    ''' controls keep whatever the previous opening left unless a handler fills them again.
    ''' </summary>
    Public frmColumn_Add As New frmColumn_Add
    Public frmColumn_Detail As New frmColumn_Detail
    Public frmProject_New As New frmProject_New
    Public frmStory_Group As New frmStory_Group
    Public frmStory_Mod As New frmStory_Mod
    ''' <summary>
    ''' Extension written to the registry by Ghiregedit. It is stored without a dot, and Ghiregedit
    ''' adds one in place, so later calls see ".ccd".
    ''' </summary>
    Public DuoiFile As String = "ccd"

    ''' <summary>
    ''' Returns the folder of the running assembly with a trailing backslash, so callers can append
    ''' a file name directly. For example, an assembly at D:\Tools\app.dll gives "D:\Tools\".
    ''' </summary>
    Public Function Return_App_Path() As String
        Dim retVal As String = Reflection.Assembly.GetExecutingAssembly.Location
        retVal = System.IO.Path.GetDirectoryName(retVal)
        ' GetDirectoryName returns a root such as "D:\" with its slash already present, so the
        ' slash is added only when it is missing. This prevents a doubled backslash.
        If Strings.Right(retVal, 1) <> "\" Then retVal = retVal & "\"
        Return retVal
    End Function

    ''' <summary>
    ''' Associates DuoiFile with ccd.exe in the application folder through HKEY_CLASSES_ROOT. With
    ''' "ccd", the key .ccd gets the default value "ccd", ccd\shell\open\command launches the exe
    ''' with the opened path quoted, and ccd\DefaultIcon points at the exe's first icon. Any
    ''' exception, such as missing write access to the registry, is caught and ignored, so a failed
    ''' registration does not interrupt the caller.
    ''' </summary>
    Public Sub Ghiregedit()

        Try

            Dim _AppPath As String = Return_App_Path() & "ccd.exe"
            If Not DuoiFile.StartsWith(".") Then DuoiFile = "." & DuoiFile
            ' Ext is the extension without its dot ("ccd" from ".ccd"). It serves both as the
            ' ProgID value of the extension key and as the name of the key that holds the open
            ' command and icon.
            Dim Ext As String = DuoiFile.Substring(1, DuoiFile.Length - 1)

            Using k As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile)
                k.SetValue("", Ext, Microsoft.Win32.RegistryValueKind.String)
            End Using

            Using k As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(Ext & "\shell\open\command")
                ' The exe path and %l are each wrapped in quotes, so paths that contain spaces
                ' reach the program as a single argument.
                k.SetValue("", """" & _AppPath & """" & " ""%l"" ", Microsoft.Win32.RegistryValueKind.String)
            End Using
            Using k As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(Ext & "\DefaultIcon")
                k.SetValue("", _AppPath & ",0", Microsoft.Win32.RegistryValueKind.String)
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Form_Default()
        Me.Text = "Concrete Column Design"

    End Sub
    ''' <summary>
    ''' Declared without a type, so it is an Object that starts at 1 and is set to 1.25 once the
    ''' form has been enlarged for a large screen.
    ''' </summary>
    Public ScreenHeight = 1

    ''' <summary>
    ''' On screens wider than 1500 and taller than 1000 pixels, the form is widened by 500 and
    ''' heightened by 350. The ScreenHeight check, together with setting it to 1.25, lets this
    ''' growth happen only once while the field keeps that value.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Bounds As Screen = Screen.FromHandle(Me.Handle) ' "FromHandle" lấy thông tin của "Screen" cho thiết bị quản lí cửa sổ được chỉ định. 
        If Bounds.Bounds.Width > 1500 AndAlso Bounds.Bounds.Height > 1000 AndAlso Me.ScreenHeight < 1.1 Then
            ScreenHeight = 1.25
            Me.Width = Me.Width + 500
            Me.Height = Me.Height + 350
        End If

        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Try
            Dim pic As PictureBox = picDetail
            pic = Nothing
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Scrolls the drawn model one column to the left by lowering the first drawn column ID,
    ''' stopping at column 1.
    ''' </summary>
    Private Sub butColumn_Past_Click(sender As Object, e As EventArgs)
        If SYS_General_Model_Col_Start_ID <= 1 Then Exit Sub
        SYS_General_Model_Col_Start_ID -= 1
        Draw_General_Model()
    End Sub

    ''' <summary>
    ''' Scrolls one column to the right. F_Col_Max is how many columns fit in the drawing. With 10
    ''' columns and room for 4, the start ID may reach 10 - 4 + 1 = 7, which shows columns 7 to 10.
    ''' Scrolling is skipped entirely when all columns already fit.
    ''' </summary>
    Private Sub butColumn_Next_Click(sender As Object, e As EventArgs)
        Dim F_Col_Max As Integer

        F_Col_Max = Return_Draw_General_Model_Col_Max()

        If Data_Column_Num <= F_Col_Max Then Exit Sub
        If SYS_General_Model_Col_Start_ID >= Data_Column_Num - F_Col_Max + 1 Then Exit Sub
        SYS_General_Model_Col_Start_ID += 1
        Draw_General_Model()

    End Sub

    Private Sub lstColumn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstColumn.SelectedIndexChanged

        Dim Sel_ID As Integer = lstColumn.SelectedIndex + 1
        If Sel_ID < 1 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Without any stories, the button only starts a new project and returns, so columns are loaded
    ''' on a later click. Otherwise, the column list from Mat_Bang_Dam.TonghopCot.Thongke_Click is
    ''' read in with 1 as the third argument, and the model and list are refreshed only when that
    ''' list is non-empty.
    ''' </summary>
    Private Sub bLoadPlan_Click(sender As Object, e As EventArgs) Handles bLoadPlan.Click

        If Data_Story_Num = 0 Then
            Project_New()
            Exit Sub
        End If
        Dim CList = Mat_Bang_Dam.TonghopCot.Thongke_Click()
        If CList.Count > 0 Then
            Project_Read_ColumnInfor(CList, Data_Story_Num, 1)
            Draw_General_Model()
            Relist_Column_List()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as bLoadPlan_Click, but after Project_New it checks the story count again and
    ''' continues in the same call when stories now exist. It passes SYS_Current_Column_ID + 1 where
    ''' the button passes 1.
    ''' </summary>
    Public Sub bLoadPlan_FromId()
        If Data_Story_Num = 0 Then
            Project_New()
        End If
        If Data_Story_Num = 0 Then Exit Sub
        Dim CList = Mat_Bang_Dam.TonghopCot.Thongke_Click()
        If CList.Count > 0 Then
            Project_Read_ColumnInfor(CList, Data_Story_Num, SYS_Current_Column_ID + 1)
            Draw_General_Model()
            Relist_Column_List()
        End If
    End Sub

    ''' <summary>
    ''' Acts on SYS_Current_Column_ID and SYS_Current_GStory_ID, which this handler only reads. It
    ''' first mirrors the current column into lstColumn, because the list-based commands (copy,
    ''' delete, move) take their target from lstColumn.SelectedIndex. Right-click builds a menu
    ''' whose items depend on the project state. Other buttons open the dialog that matches the
    ''' clicked area.
    ''' </summary>
    Private Sub picModel_MouseDown(sender As Object, e As MouseEventArgs)

        Debug.Print("SYS_Current_Column_ID=" & SYS_Current_Column_ID & " SYS_Current_GStory_ID=" & SYS_Current_GStory_ID)

        ' The 1-based column ID becomes a 0-based list index, and this is done only when that
        ' entry exists in the list.
        If SYS_Current_Column_ID > 0 Then
            If SYS_Current_Column_ID <= lstColumn.Items.Count Then
                lstColumn.SelectedIndex = SYS_Current_Column_ID - 1
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim objStrip As New ContextMenuStrip
            Dim tsNew As New ToolStripMenuItem("Dự án mới")
            AddHandler tsNew.Click, AddressOf bNewPlan_Click
            objStrip.Items.AddRange(New ToolStripItem() {tsNew})
            ' Story and column items are offered only once the project has stories. The
            ' column-specific items also need a current column within 1 to Data_Column_Num.
            If Data_Story_Num > 0 Then
                Dim tsEditStory As New ToolStripMenuItem("Sửa tầng")
                objStrip.Items.Add(tsEditStory)
                AddHandler tsEditStory.Click, AddressOf bEditStories_Click

                Dim tsAdd As New ToolStripMenuItem("Thêm cột")
                objStrip.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, tsAdd})
                AddHandler tsAdd.Click, AddressOf bAddColumn_Click

                If SYS_Current_Column_ID > 0 Then
                    If SYS_Current_Column_ID <= Data_Column_Num Then

                        With Data_Column_List(SYS_Current_Column_ID)
                            Dim tsEditCol As New ToolStripMenuItem("Sửa cột " & .A_Label.Trim)
                            Dim tsCopyCol As New ToolStripMenuItem("Copy cột " & .A_Label.Trim)
                            Dim tsDeleteCol As New ToolStripMenuItem("Xóa cột " & .A_Label.Trim)
                            tsDeleteCol.ForeColor = Color.Red
                            Dim tsToLeft As New ToolStripMenuItem("Di chuyển " & .A_Label.Trim & " sang trái <=")
                            Dim tsToRight As New ToolStripMenuItem("Di chuyển " & .A_Label.Trim & " sang phải =>")
                            objStrip.Items.AddRange(New ToolStripItem() {tsEditCol, tsCopyCol, tsDeleteCol, New ToolStripSeparator, tsToLeft, tsToRight})
                            AddHandler tsEditCol.Click, AddressOf bEditColumn_Click
                            AddHandler tsCopyCol.Click, AddressOf bCopyColumn_Click
                            AddHandler tsDeleteCol.Click, AddressOf bDeleteColumn_Click
                            ' The "move left/right" items reuse bToUp_Click and bToDown_Click,
                            ' which shift the selected column by one position.
                            AddHandler tsToLeft.Click, AddressOf bToUp_Click
                            AddHandler tsToRight.Click, AddressOf bToDown_Click

                        End With

                    End If
                End If

                If Data_Story_Num > 0 Then
                    If Not Data_Story_List Is Nothing Then
                        If SYS_Current_GStory_ID >= 0 Then
                            If SYS_Current_GStory_ID <= Data_Story_Num Then
                                Dim tsLoad_Column_From_Plan As New ToolStripMenuItem("Thêm cột cho tầng " & Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim & "/" & Data_Story_Num)
                                AddHandler tsLoad_Column_From_Plan.Click, Sub(sender1, e1) bLoadPlan_FromId()

                            End If
                        End If

                    End If
                End If


            End If


        Else
            ' For a click that is not a right-click, the order of checks decides the action. An
            ' empty project opens a new one. An ID below the first drawn column opens the story
            ' editor at GStory - 1. An ID past the last column opens Add Column. Inside the column
            ' range, a story ID outside 1 to Data_Story_Group_Num edits the column itself, and
            ' otherwise the detail dialog opens.
            If Data_Story_Num = 0 Then 'Dự án mới
                bNewPlan_Click(sender, e)
            Else
                If SYS_Current_Column_ID < SYS_General_Model_Col_Start_ID Or SYS_Current_Column_ID > Data_Column_Num Then
                    If SYS_Current_Column_ID < SYS_General_Model_Col_Start_ID Then
                        Debug.Print("SYS_Current_GStory_ID=" & SYS_Current_GStory_ID)
                        frmStory_Mod.Relist_Story_Table(SYS_Current_GStory_ID - 1)
                        frmStory_Mod.ShowDialog()
                    Else
                        bAddColumn_Click(sender, e)
                    End If
                Else
                    If Data_Column_Num = 0 Then Exit Sub
                    If SYS_Current_GStory_ID < 1 Or SYS_Current_GStory_ID > Data_Story_Group_Num Then 'click vào tiêu đề cột --> vào sửa thuộc tính cột
                        If SYS_Current_Column_ID >= 1 Then
                            If SYS_Current_Column_ID <= Data_Column_Num Then
                                EditColumn(SYS_Current_Column_ID)
                            End If

                        End If
                    Else
                        If Data_Column_Num = 0 Or Data_Story_Num = 0 Then Exit Sub
                        ' The detail dialog opens only for story groups where this column actually
                        ' exists (A_Exist). Clicking a cell the column does not span does nothing.
                        If Not Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).A_Exist Then
                            Exit Sub
                        End If
                        ShowColumnDetail()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills frmColumn_Detail from the properties of the current column in the current story group,
    ''' then shows it modally. SYS_Load_File_Status stays True while the controls are filled and is
    ''' reset just before the dialog opens. Both SYS_Current_Column_ID and SYS_Current_GStory_ID
    ''' must already point at an existing cell, as picModel_MouseDown ensures.
    ''' </summary>
    Public Sub ShowColumnDetail()
        Dim i As Integer
        Dim F_nCx As Integer
        Dim F_nCy As Integer
        Dim Col_Prop As molSYS_TYPE.DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID)

        SYS_Load_File_Status = True
        With frmColumn_Detail
            .cboNCx.Items.Clear()
            .chkGEI_Apply_To_Upper.Checked = False
            ' For a rectangular column, the choice of bar counts on side Cx runs from 2 to Cx / 50
            ' (truncated). For example, Cx = 300 gives 2 to 6. A Cx below 100 leaves the combo
            ' empty.
            F_nCx = Int(Col_Prop.B_Section.A_Cx / 50)
            If Not Data_Column_List(SYS_Current_Column_ID).F_Rectangle Then ' cột tròn: số thanh thép theo chu vi
                ' For a round column, the count is taken around the perimeter instead: a circle of
                ' diameter Cx - 70 divided by 50. For example, Cx = 400 gives 2 × 165 × 3.14 / 50
                ' = 20.7, which truncates to a maximum of 20.
                F_nCx = Int(2 * (0.5 * Col_Prop.B_Section.A_Cx - 25 - 10) * 3.14 / 50)
            End If

            For i = 2 To F_nCx
                .cboNCx.Items.Add(i)
            Next i
            FORM_Set_Combo_Select_Item(.cboNCx, Col_Prop.C_Bar.E_nCx)
            .cboNCy.Items.Clear()
            F_nCy = Int(Col_Prop.B_Section.B_Cy / 50)
            For i = 2 To F_nCy
                .cboNCy.Items.Add(i)
            Next i

            If Data_Column_List(SYS_Current_Column_ID).F_Rectangle = False Then
                .lbCy.Visible = False
                .cboNCy.Visible = False
            Else
                .lbCy.Visible = True
                .cboNCy.Visible = True
            End If

            ' The second row of the bar table matches the first row's height for rectangles and
            ' collapses to 0 for round columns, which hides the Cy bar count along with the label
            ' and combo.
            .tbThepCotChinh.RowStyles(1).Height = If(Data_Column_List(SYS_Current_Column_ID).F_Rectangle, .tbThepCotChinh.RowStyles(0).Height, 0)

            .lbCx.Text = If(Data_Column_List(SYS_Current_Column_ID).F_Rectangle, "Số lượng thanh thép cạnh Cx:", "Số lượng thanh thép (max=" & F_nCx & "):")

            FORM_Set_Combo_Select_Item(.cboNCy, Col_Prop.C_Bar.F_nCy)

            FORM_Set_Combo_Select_Item(.cboFi_Bar_Main, Col_Prop.C_Bar.B_Fi_Main)
            .chkBar_Add.Checked = Col_Prop.C_Bar.D_Fi_Use_Sub
            If Col_Prop.C_Bar.D_Fi_Use_Sub Then
                FORM_Set_Combo_Select_Item(.cboFi_Bar_Add, Col_Prop.C_Bar.C_Fi_Sub)
            End If
            .lblBar_Num.Text = Return_Tong_Hop_So_Luong_Thep_Doc(SYS_Current_Column_ID, SYS_Current_GStory_ID)
            .lblBar_As.Text = Math.Round(Return_Tong_Hop_Dien_Tich_Thep_Doc(SYS_Current_Column_ID, SYS_Current_GStory_ID), 2)
            ' The ratio is As divided by Cx and Cy, times 10000, and it reads the rounded As back
            ' from the label text. For example, As = 12.32 with a 300 × 300 section gives 12.32 /
            ' 90000 × 10000 = 1.37 %.
            .lblBar_Muy.Text = Math.Round(.lblBar_As.Text / Col_Prop.B_Section.A_Cx / Col_Prop.B_Section.B_Cy * 10000, 2) & " %"

            FORM_Set_Combo_Select_Item(.cboFi_STI_Main, Col_Prop.D_Stirrup.A_Fi_Main)
            FORM_Set_Combo_Select_Item(.cboFi_STI_Add, Col_Prop.D_Stirrup.E_Sub_Fi)

            Draw_Detail_Section(SYS_Current_Column_ID, SYS_Current_GStory_ID)

            .lbColumnName.Text = Data_Column_List(SYS_Current_Column_ID).A_Label.Trim
            .lbStoryName.Text = Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim
            .lbSteelSection.Text = If(Data_Column_List(SYS_Current_Column_ID).F_Rectangle, "HCN", "Tròn")

        End With

        ' Copies this column's properties and its X and Y stirrup lists for every story group into
        ' index 0, which is never a real column ID here. Only the stirrup entries that the group's
        ' G_Sub_Nx and H_Sub_Ny counts say are in use are copied.
        For A = 1 To Data_Story_Group_Num
            Data_Column_Properties_List(0, A) = Data_Column_Properties_List(SYS_Current_Column_ID, A)
            For B = 1 To Data_Column_Properties_List(SYS_Current_Column_ID, A).D_Stirrup.G_Sub_Nx
                Data_Column_Stirrup_X_List(0, A, B) = Data_Column_Stirrup_X_List(SYS_Current_Column_ID, A, B)
            Next B
            For B = 1 To Data_Column_Properties_List(SYS_Current_Column_ID, A).D_Stirrup.H_Sub_Ny
                Data_Column_Stirrup_Y_List(0, A, B) = Data_Column_Stirrup_Y_List(SYS_Current_Column_ID, A, B)
            Next B
        Next A


        SYS_Load_File_Status = False

        frmColumn_Detail.ShowDialog()

    End Sub
    Private Sub Panel1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub
    ''' <summary>
    ''' Drag state for moving the form by Panel1. The cursor and form positions are captured on
    ''' mouse down and used as fixed origins for every move until mouse up.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    Dim lastMousePosition As Point

    ''' <summary>
    ''' Moves the form by the cursor's offset from where the drag began, then clamps it inside the
    ''' virtual screen. For example, with an 800-wide form on a 1920-wide screen, a target X of 1500
    ''' is pulled back to 1120.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width   'chiều rộng của toàn màn hình
        Dim virtualScreenHeight As Integer = SystemInformation.VirtualScreen.Height 'Chiều cao của toàn màn hình
        If drag Then
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor)) 'Vị trí di chuyển của chuột 
            Dim newForm As Point = Point.Add(dragForm, New Size(dif))               'Vị trí di chuyển của form

            'code đoạn sau chỉ để ngăn form di chuyển vào vùng nằm ngoài màn hình(Bottom,Top,Left,Right)
            If newForm.X < 0 Then newForm.X = 0
            If newForm.Y < 0 Then newForm.Y = 0
            If newForm.X + Me.Width > screenWidth Then newForm.X = screenWidth - Me.Width
            If newForm.Y + Me.Height > virtualScreenHeight Then newForm.Y = virtualScreenHeight - Me.Height

            Me.Location = newForm

        End If

    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub


    Public Sub bNewPlan_Click(sender As Object, e As EventArgs) Handles bNewPlan.Click
        Project_New()
    End Sub

    Private Sub BOpenProject_Click(sender As Object, e As EventArgs) Handles bOpenProject.Click
        Project_Open()
    End Sub

    Private Sub BSaveProject_Click(sender As Object, e As EventArgs) Handles bSaveProject.Click
        Project_Save()
    End Sub

    Private Sub BSaveAsProject_Click(sender As Object, e As EventArgs) Handles bSaveAsProject.Click
        Project_Save_As()
    End Sub

    ''' <summary>
    ''' Lists every story in frmStory_Group and ticks those that begin a story group. For example,
    ''' groups starting at stories 1 and 4 tick items 0 and 3. Each item is ticked right after it is
    ''' added, so its index already exists.
    ''' </summary>
    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles Button1.Click

        With frmStory_Group.lstStory
            .Items.Clear()

            For A = 1 To Data_Story_Num
                .Items.Add(Data_Story_List(A).A_Label.Trim)
                For B = 1 To Data_Story_Group_Num
                    If Data_Story_Group_List(B).A_Story_Start = A Then
                        .SetItemChecked(A - 1, True)
                        Exit For
                    End If
                Next B
            Next A

        End With
        frmStory_Group.ShowDialog()

    End Sub

    Public Sub bEditStories_Click(sender As Object, e As EventArgs) Handles bEditStories.Click
        frmStory_Mod.Relist_Story_Table(0)

        frmStory_Mod.ShowDialog()

    End Sub
    ''' <summary>
    ''' Opens frmColumn_Add in Add mode. If there are no story groups, it first starts a new project
    ''' and gives up if that still leaves none. The name and section sizes are taken from the
    ''' registry, defaulting to "C1" and 300 × 300.
    ''' </summary>
    Public Sub bAddColumn_Click(sender As Object, e As EventArgs) Handles bAddColumn.Click

        Dim A, i As Integer

        Debug.Print("Data_Story_Group_Num=" & Data_Story_Group_Num)

        If Data_Story_Group_Num = 0 Then
            Project_New()
        End If

        If Data_Story_Group_Num = 0 Then
            Exit Sub
        End If

        With frmColumn_Add
            .txtColumn_Name.Text = Regs.Get("ObveRia\NT\TKC", .txtColumn_Name.Name, "C1", Nothing)
            .Rectangle.Checked = True

            .txtCx.Text = Regs.Get("ByDemands\NT\TKC", .txtCx.Name, "300", Nothing)
            .txtCy.Text = Regs.Get("ByDemands\NT\TKC", .txtCy.Name, "300", Nothing)

            ' The start combo lists the first story of each story group, so its index is a group
            ' index, not a story number.
            With .cboStory_Start
                .Items.Clear()
                For A = 1 To Data_Story_Group_Num
                    i = Data_Story_Group_List(A).A_Story_Start
                    .Items.Add(Data_Story_List(i).A_Label.Trim)
                Next A
                .SelectedIndex = 0
            End With

            ' Data1 has one row per story group. Columns 2 and 3 receive the default Cx and Cy, so
            ' each group starts with the same section.
            For A = 0 To Data_Story_Group_Num - 1
                .Data1(2, A).Value = .txtCx.Text
                .Data1(3, A).Value = .txtCy.Text
            Next A
            Global.vallavan.Ve_Cot.frmColumn_Add.AddType = ColumnAddType.Add
            .bOK.Text = Global.vallavan.Ve_Cot.frmColumn_Add.AddType.ToString
            ' A result of 1 is DialogResult.OK. Only then is Maths.Increase of the accepted name
            ' stored, so the next Add starts from the following name, and the model and list are
            ' refreshed.
            If .ShowDialog() = 1 Then
                Regs.Set("ObveRia\NT\TKC", .txtColumn_Name.Name, Maths.Increase(.txtColumn_Name.Text, 1), Nothing)
                Debug.Print("set new name=" & Regs.Get("ObveRia\NT\TKC", .txtColumn_Name.Name, "C1", Nothing))
                Draw_General_Model()
                Relist_Column_List()
            End If
        End With


    End Sub

    Public Sub bEditColumn_Click(sender As Object, e As EventArgs) Handles bEditColumn.Click

        If Data_Story_Num = 0 Then Exit Sub

        Dim Sel_ID As Integer = lstColumn.SelectedIndex + 1

        If Sel_ID < 1 Then Exit Sub
        EditColumn(Sel_ID)

    End Sub
    ''' <summary>
    ''' Opens frmColumn_Add in Edit mode for column Sel_ID, prefilled with its name, quantity,
    ''' shape, story range and per-group sections. On OK it redraws, relists and advances the stored
    ''' default name just as Add does.
    ''' </summary>
    Public Sub EditColumn(ByVal Sel_ID As Integer)

        Dim A, i As Integer
        ' frmColumn_Add writes the edit to SYS_Current_Column_ID.
        SYS_Current_Column_ID = Sel_ID

        With frmColumn_Add

            .txtColumn_Name.Text = Data_Column_List(Sel_ID).A_Label.Trim
            .txtColumn_Quantity.Text = Data_Column_List(Sel_ID).D_Quantity.ToString
            .Rectangle.Checked = Data_Column_List(Sel_ID).F_Rectangle
            .Circle.Checked = Not (Data_Column_List(Sel_ID).F_Rectangle)

            With .cboStory_Start
                .Items.Clear()
                For A = 1 To Data_Story_Group_Num
                    i = Data_Story_Group_List(A).A_Story_Start
                    .Items.Add(Data_Story_List(i).A_Label.Trim)
                Next A
                .SelectedIndex = 0
            End With

            ' The start index is B_Story_Start - 1, and the end index is the offset from the
            ' start. For example, a column spanning 2 to 4 selects start index 1 and end index 2.
            .cboStory_Start.SelectedIndex = Data_Column_List(Sel_ID).B_Story_Start - 1

            .cboStory_End.SelectedIndex = Data_Column_List(Sel_ID).C_Story_End - Data_Column_List(Sel_ID).B_Story_Start

            With Data_Column_List(Sel_ID)
                ' Rows of Data1 are counted from the column's own start. For a span of 2 to 4,
                ' rows 0, 1 and 2 receive the sections of groups 2, 3 and 4.
                For A = .B_Story_Start To .C_Story_End

                    With Data_Column_Properties_List(Sel_ID, A)

                        frmColumn_Add.Data1(2, A - Data_Column_List(Sel_ID).B_Story_Start).Value =
                        Data_Column_Properties_List(Sel_ID, A).B_Section.A_Cx
                        frmColumn_Add.Data1(3, A - Data_Column_List(Sel_ID).B_Story_Start).Value =
                        Data_Column_Properties_List(Sel_ID, A).B_Section.B_Cy
                    End With

                Next A

            End With
            Global.vallavan.Ve_Cot.frmColumn_Add.AddType = ColumnAddType.Edit

            .bOK.Text = Global.vallavan.Ve_Cot.frmColumn_Add.AddType.ToString

            If .ShowDialog() = 1 Then
                Draw_General_Model()
                Relist_Column_List()
                Regs.Set("ObveRia\NT\TKC", .txtColumn_Name.Name, Maths.Increase(.txtColumn_Name.Text, 1), Nothing)
                Debug.Print("set new name=" & Regs.Get("ObveRia\NT\TKC", .txtColumn_Name.Name, "C1", Nothing))
            End If
        End With

    End Sub
    ''' <summary>
    ''' Opens frmColumn_Add in Copy mode with the selected column's data and its name followed by
    ''' "*". After OK, the last list entry is selected and moved to position Sel_ID + 1, so a copy
    ''' that lands at the end of the list ends up directly after its source.
    ''' </summary>
    Public Sub bCopyColumn_Click(sender As Object, e As EventArgs) Handles bCopyColumn.Click

        If Data_Story_Group_Num = 0 Then Exit Sub

        Dim Sel_ID As Integer = lstColumn.SelectedIndex + 1

        If Sel_ID < 1 Then Exit Sub

        Dim A, i As Integer

        With frmColumn_Add
            .txtColumn_Name.Text = Regs.Get("ObveRia\NT\TKC", .txtColumn_Name.Name, "C1", Nothing)

            .txtColumn_Name.Text = Data_Column_List(Sel_ID).A_Label.Trim
            .txtColumn_Quantity.Text = Data_Column_List(Sel_ID).D_Quantity.ToString
            .Rectangle.Checked = Data_Column_List(Sel_ID).F_Rectangle
            .Circle.Checked = Not (Data_Column_List(Sel_ID).F_Rectangle)


            With .cboStory_Start
                .Items.Clear()
                For A = 1 To Data_Story_Group_Num
                    i = Data_Story_Group_List(A).A_Story_Start
                    .Items.Add(Data_Story_List(i).A_Label.Trim)
                Next A
                .SelectedIndex = 0
            End With

            .cboStory_Start.SelectedIndex = Data_Column_List(Sel_ID).B_Story_Start - 1

            .cboStory_End.SelectedIndex = Data_Column_List(Sel_ID).C_Story_End - Data_Column_List(Sel_ID).B_Story_Start

            With Data_Column_List(Sel_ID)
                For A = .B_Story_Start To .C_Story_End

                    With Data_Column_Properties_List(Sel_ID, A)

                        frmColumn_Add.Data1(2, A - Data_Column_List(Sel_ID).B_Story_Start).Value =
                        Data_Column_Properties_List(Sel_ID, A).B_Section.A_Cx
                        frmColumn_Add.Data1(3, A - Data_Column_List(Sel_ID).B_Story_Start).Value =
                        Data_Column_Properties_List(Sel_ID, A).B_Section.B_Cy
                    End With

                Next A

            End With
            .txtColumn_Name.Text &= "*"
            Global.vallavan.Ve_Cot.frmColumn_Add.AddType = ColumnAddType.Copy
            .bOK.Text = Global.vallavan.Ve_Cot.frmColumn_Add.AddType.ToString

            If .ShowDialog() = 1 Then
                Draw_General_Model()
                Relist_Column_List()
                Regs.Set("ObveRia\NT\TKC", .txtColumn_Name.Name, Maths.Increase(.txtColumn_Name.Text, 1), Nothing)
                lstColumn.SelectedIndex = lstColumn.Items.Count - 1
                ' Worked example: copying column 3 when 5 already exist leaves 6 entries. Index 5
                ' is selected and ChangeLocation(3 - 5 = -2) moves entry 6 to position 4.
                ChangeLocation(Sel_ID - lstColumn.SelectedIndex)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Offsets of -1000 and 1000 act as "move to first" and "move to last" because ChangeLocation
    ''' clamps the target into 1 to Data_Column_Num.
    ''' </summary>
    Public Sub bToTop_Click(sender As Object, e As EventArgs) Handles bToTop.Click
        ChangeLocation(-1000)

    End Sub
    Public Sub bToUp_Click(sender As Object, e As EventArgs) Handles bToUp.Click
        ChangeLocation(-1)
    End Sub
    Public Sub bToDown_Click(sender As Object, e As EventArgs) Handles bToDown.Click
        ChangeLocation(1)

    End Sub
    Public Sub bToBottom_Click(sender As Object, e As EventArgs) Handles bToBottom.Click

        ChangeLocation(1000)

    End Sub
    ''' <summary>
    ''' Moves the column selected in lstColumn by change positions. The target is clamped to 1 to
    ''' Data_Column_Num, and the column is carried there by calling SwapColumn on each adjacent pair
    ''' along the way. The selection then follows it to the new position before the model and list
    ''' are redrawn.
    ''' </summary>
    Public Sub ChangeLocation(change As Integer)
        If Data_Column_Num = 0 Or Data_Story_Num = 0 Then Exit Sub

        Dim Sel_ID As Integer = lstColumn.SelectedIndex + 1

        If Sel_ID < 1 Then Exit Sub

        Dim nextind As Integer = Sel_ID + change
        If nextind < 1 Then nextind = 1
        If nextind > Data_Column_Num Then nextind = Data_Column_Num

        Dim ind = Sel_ID - 1
        Debug.Print("ChangeLocation: Sel_ID=" & Sel_ID & " nextind=" & nextind)
        ' When clamping leaves the target equal to the start (for example, moving the first column
        ' up), no swap is made.
        If nextind = Sel_ID Then
            Debug.Print("ChangeLocation: Không thay đổi thứ tự")
        ElseIf change = -1 OrElse change = 1 Then
            SwapColumn(Me, ind + 1, ind + change + 1)
        ElseIf nextind < Sel_ID Then
            ' Moving toward the front swaps downward from the selected position. For example,
            ' Sel_ID 6 with target 4 swaps positions 6 and 5, then 5 and 4.
            While ind >= nextind
                SwapColumn(Me, ind + 1, ind + If(change > 0, 1, -1) + 1)
                ind -= 1
            End While
        ElseIf nextind > Sel_ID Then
            ' Moving toward the back swaps upward. For example, Sel_ID 5 with target 7 on a
            ' 7-column project swaps 5 and 6, then 6 and 7.
            While ind < nextind - 1
                SwapColumn(Me, ind + 1, ind + If(change > 0, 1, -1) + 1)
                ind += 1
            End While
        End If
        lstColumn.SelectedIndex = nextind - 1

        Draw_General_Model()
        Relist_Column_List()

    End Sub

    ''' <summary>
    ''' When Active_main.Kiem_Tra_Ban_Quyen99 returns True and at least one column exists, setting
    ''' DialogResult to OK closes this form when it runs as a modal dialog, so the caller can
    ''' continue. When it returns False, an Active_main form is shown modally through AutoCAD's
    ''' ShowModalDialog instead.
    ''' </summary>
    Private Sub bDrawing_Click(sender As Object, e As EventArgs) Handles bDrawing.Click

        Dim Active As New Active_main

        Dim Dong_bo As Boolean = Active.Kiem_Tra_Ban_Quyen99

        If Dong_bo Then
            If Data_Column_Num > 0 Then
                Me.DialogResult = DialogResult.OK
            End If
        Else
            Dim frm As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End If

    End Sub

    ''' <summary>
    ''' Draws a dashed black border around every cell of tpMain, including empty cells.
    ''' </summary>
    Private Sub tpMain_CellPaint(sender As Object, e As TableLayoutCellPaintEventArgs) Handles tpMain.CellPaint
        Dim r As Rectangle
        r = e.CellBounds()
        ControlPaint.DrawBorder(e.Graphics, r, Color.Black, ButtonBorderStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Builds a fresh context menu on each right press and assigns it to PanelMain, so the menu
    ''' that appears reflects the current project state. The handlers are bound to FRMS.frmMain
    ''' rather than Me, so the items act on that instance.
    ''' </summary>
    Private Sub PanelMain_MouseDown(sender As Object, e As MouseEventArgs) Handles PanelMain.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim objStrip As New ContextMenuStrip
            Dim tsNew As New ToolStripMenuItem("Dự án mới")
            AddHandler tsNew.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            objStrip.Items.AddRange(New ToolStripItem() {tsNew})
            If Data_Story_Num > 0 Then
                Dim tsEditStory As New ToolStripMenuItem("Sửa tầng")
                objStrip.Items.Add(tsEditStory)
                AddHandler tsEditStory.Click, AddressOf FRMS.frmMain.bEditStories_Click

                Dim tsAdd As New ToolStripMenuItem("Thêm cột")
                objStrip.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, tsAdd})
                AddHandler tsAdd.Click, AddressOf FRMS.frmMain.bAddColumn_Click


                If Data_Story_Num > 0 Then
                    If Not Data_Story_List Is Nothing Then
                        If SYS_Current_GStory_ID >= 1 Then
                            If SYS_Current_GStory_ID <= Data_Story_Num Then
                                Dim tsLoad_Column_From_Plan As New ToolStripMenuItem("Thêm cột cho tầng " & Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim & "/" & Data_Story_Num)
                                ' bLoadPlan_FromId has no parameters, and VB's relaxed delegate
                                ' conversion lets it handle Click directly.
                                AddHandler tsLoad_Column_From_Plan.Click, AddressOf FRMS.frmMain.bLoadPlan_FromId
                                objStrip.Items.Add(tsLoad_Column_From_Plan)
                            End If
                        End If

                    End If
                End If


            End If

            PanelMain.ContextMenuStrip = objStrip
        End If

    End Sub

    ''' <summary>
    ''' Same menu as PanelMain_MouseDown, attached to tpMain. The item for loading columns into a
    ''' story appears only when SYS_Current_GStory_ID is within 1 to Data_Story_Num.
    ''' </summary>
    Private Sub tpMain_MouseDown(sender As Object, e As MouseEventArgs) Handles tpMain.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim objStrip As New ContextMenuStrip
            Dim tsNew As New ToolStripMenuItem("Dự án mới")
            AddHandler tsNew.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            objStrip.Items.AddRange(New ToolStripItem() {tsNew})
            If Data_Story_Num > 0 Then
                Dim tsEditStory As New ToolStripMenuItem("Sửa tầng")
                objStrip.Items.Add(tsEditStory)
                AddHandler tsEditStory.Click, AddressOf FRMS.frmMain.bEditStories_Click

                Dim tsAdd As New ToolStripMenuItem("Thêm cột")
                objStrip.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, tsAdd})
                AddHandler tsAdd.Click, AddressOf FRMS.frmMain.bAddColumn_Click

                If Data_Story_Num > 0 Then
                    If Not Data_Story_List Is Nothing Then
                        If SYS_Current_GStory_ID >= 1 Then
                            If SYS_Current_GStory_ID <= Data_Story_Num Then
                                Dim tsLoad_Column_From_Plan As New ToolStripMenuItem("Thêm cột cho tầng " & Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim & "/" & Data_Story_Num)
                                AddHandler tsLoad_Column_From_Plan.Click, AddressOf FRMS.frmMain.bLoadPlan_FromId
                                objStrip.Items.Add(tsLoad_Column_From_Plan)
                            End If
                        End If

                    End If
                End If


            End If
            tpMain.ContextMenuStrip = objStrip
        End If
    End Sub

    ''' <summary>
    ''' Marks the link as visited, then passes its address to Process.Start so the shell opens it
    ''' with the default handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        ' Navigate to a URL.
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=lgOKmHPbArc&t=52s")
    End Sub

    Private Sub btn_In_AutoCAD_Click(sender As Object, e As EventArgs) Handles btn_In_AutoCAD.Click

        View_AutoCAD()

    End Sub
    ''' <summary>
    ''' After an OK/Cancel confirmation, the selected column is carried to the last position by
    ''' adjacent swaps, and the count is reduced so that last slot falls outside the column range.
    ''' For example, deleting column 2 of 4 swaps 2 and 3, then 3 and 4, and leaves 3 columns.
    ''' </summary>
    Public Sub bDeleteColumn_Click(sender As Object, e As EventArgs) Handles bDeleteColumn.Click
        Dim Sel_ID As Integer = lstColumn.SelectedIndex + 1

        If Sel_ID < 1 Then Exit Sub

        Dim A As Integer

        If MsgBox("Bạn muốn xóa cột: " & Data_Column_List(Sel_ID).A_Label.Trim & " ?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Xac minh:") = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        For A = Sel_ID To Data_Column_Num - 1
            SwapColumn(Me, A, A + 1)
        Next A
        Data_Column_Num -= 1
        Draw_General_Model()
        Relist_Column_List()
    End Sub
End Class
End Namespace
