' The main window of a concrete column design program: it can register a file extension so that
' opening a project file starts the program, and it loads a project passed on the command line.
' Moving the pointer over picModel turns the pointer position into a current column and story
' group, kept in shared SYS_ variables that Draw_General_Model and the mouse-down handler both
' read. Mouse-down copies that column into row 0 of the shared arrays and opens the detail dialog.
' Buttons scroll the visible range of columns, delete a column by shifting later rows down, and
' call the project new, open and save routines. A second MouseMove handler and the Paint handler
' draw a crosshair on the same picture box.
Imports System.Drawing
Imports Microsoft.Win32
Imports System.IO
Public Class frmMain
    ''' <summary>
    ''' Ghiregedit adds a leading dot to this value, so after one call it holds ".ccd".
    ''' </summary>
    Public DuoiFile As String = "ccd"
    ''' <summary>
    ''' Appends a backslash only when the directory lacks one, so callers can add a file name
    ''' directly: a folder ending in "\bin" becomes "...\bin\".
    ''' </summary>
    Public Function Return_App_Path() As String
        Dim sAppPath As String
        sAppPath = Reflection.Assembly.GetExecutingAssembly.Location
        sAppPath = System.IO.Path.GetDirectoryName(sAppPath)
        If Microsoft.VisualBasic.Right(sAppPath, 1) <> "\" Then
            sAppPath = sAppPath & "\"
        End If
        Return sAppPath
    End Function
    Public Sub Ghiregedit()
        Try
            Dim Tenfile As String
            Dim Tenphanmo As String
            Dim tuychon As String
            Tenfile = Return_App_Path() & "ccd.exe"
            ' With ".ccd" the extension key is ".ccd" and Tenphanmo becomes "ccd", the class name
            ' the extension key points to.
            If DuoiFile.StartsWith(".") = False Then
                DuoiFile = "." & DuoiFile
            End If
            Tenphanmo = DuoiFile.Substring(1, DuoiFile.Length - 1)
            tuychon = ""
            ' Any exception here, such as having no right to write under HKEY_CLASSES_ROOT, goes
            ' to the empty Catch, so the method returns without telling the user.
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile)
                k.SetValue("", Tenphanmo, RegistryValueKind.String)
            End Using
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(Tenphanmo & "\shell\open\command")
                ' The open command is the quoted executable, then the quoted file path (%l), then
                ' tuychon, which is empty. frmMain_Load strips those quotes back off.
                k.SetValue("", """" & Tenfile & """" & " " & """" & "%l" & """" & " " & tuychon, RegistryValueKind.String)
            End Using
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(Tenphanmo & "\DefaultIcon")
                ' The ",0" suffix selects the first icon stored in the executable.
                k.SetValue("", Tenfile & ",0", RegistryValueKind.String)
            End Using
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Form_Default()
        Me.Text = "Concrete Column Design"
    End Sub
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Runs only when arguments were given, that is, when the program was started by
            ' opening a file.
            If Command() <> "" Then
                ' The registered .ccd file type passes the project file, in quotes.
                Project_Clear()
                ' The registered command wraps the path in quotes, so spaces are trimmed first and
                ' then the quote characters.
                SYS_FILE_PROJECT = Command().Trim().Trim(""""c)
                ' The reader would create a missing file and its folder, so a missing file is not read.
                Dim tOpen_Done As Boolean = File.Exists(SYS_FILE_PROJECT)
                ' tOpen_Done starts as the existence check. The error message shows whenever it is
                ' False after this line, so the list and model are redrawn only after a successful
                ' read.
                If tOpen_Done Then Project_Open_Ex(SYS_FILE_PROJECT, tOpen_Done)
                If tOpen_Done = False Then
                    MsgBox("Đọc file không thành công!", vbInformation, "Thông báo!")
                    Exit Sub
                End If
                ReList_Column_List()
                Draw_General_Model()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            ' The form's outer Width and Height are used, so picModel reaches to 6 pixels short of
            ' the form edge. picDetail then takes exactly the same bounds, lying over picModel.
            picModel.Width = Me.Width - picModel.Left - 6
            picModel.Height = Me.Height - picModel.Top - 6
            With picDetail
                .Left = picModel.Left
                .Top = picModel.Top
                .Width = picModel.Width
                .Height = picModel.Height
            End With
            lstColumn.Height = Me.Height - lstColumn.Top - 6

        Catch ex As Exception
        End Try
    End Sub
    Private Sub butColumn_Past_Click(sender As Object, e As EventArgs) Handles butColumn_Past.Click
        ' Column IDs start at 1, so scrolling left stops once the first column is visible.
        If SYS_General_Model_Col_Start_ID <= 1 Then Exit Sub
        SYS_General_Model_Col_Start_ID -= 1
        Draw_General_Model()
    End Sub
    Private Sub butColumn_Next_Click(sender As Object, e As EventArgs) Handles butColumn_Next.Click
        ' i is the number of columns that fit in the drawing. If every column fits, there is
        ' nothing to scroll.
        Dim i As Integer = Return_Draw_General_Model_Col_Max()
        If Data_Column_Num <= i Then Exit Sub
        ' The last allowed start is Data_Column_Num - i + 1. With 10 columns and 4 visible, start
        ' stops at 7, showing columns 7 to 10.
        If SYS_General_Model_Col_Start_ID >= (Data_Column_Num - i + 1) Then Exit Sub
        SYS_General_Model_Col_Start_ID += 1
        Draw_General_Model()
    End Sub
    Private Sub picDetail_Click(sender As Object, e As EventArgs) Handles picDetail.Click

    End Sub
    Private Sub lstColumn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstColumn.SelectedIndexChanged
        Dim K1 As Integer = lstColumn.SelectedIndex + 1

    End Sub
    Private Sub picModel_Click(sender As Object, e As EventArgs) Handles picModel.Click

    End Sub
    Private Sub picModel_MouseDown(sender As Object, e As MouseEventArgs) Handles picModel.MouseDown
        ' The current IDs come from picModel_MouseMove. A pointer outside the grid can give values
        ' out of range, so each bound is checked before indexing.
        If (Data_Column_Num = 0 Or Data_Story_Num = 0) Then Return
        If (SYS_Current_Column_ID < 1 Or SYS_Current_Column_ID > Data_Column_Num) Then Return
        If (SYS_Current_GStory_ID < 1 Or SYS_Current_GStory_ID > Data_Story_Group_Num) Then Return
        ' A_Exist False means this column has no section in that story group, so no dialog opens.
        If Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).A_Exist = False Then Return
        Dim P1 As DATA_COLUMN_PROPERTIES_INFO
        P1 = Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID)

        SYS_Load_File_Status = True
        With frmColumn_Detail
            Dim i As Integer, j As Integer
            .cboNCx.Items.Clear()
            .chkGEI_Apply_To_Upper.Checked = False
            ' The count of bar spaces offered is the side divided by 50, floored. Cx 400 gives 8,
            ' so the combo lists 2 to 8. A side under 100 leaves the list empty.
            i = Int(P1.B_Section.A_Cx / 50)
            For j = 2 To i
                .cboNCx.Items.Add(j)
            Next
            FORM_Set_Combo_Select_Item(.cboNCx, P1.C_Bar.E_nCx)

            .cboNCy.Items.Clear()
            i = Int(P1.B_Section.B_Cy / 50) ''== So cien cot toi da co the duoc chia
            For j = 2 To i
                .cboNCy.Items.Add(j)
            Next
            FORM_Set_Combo_Select_Item(.cboNCy, P1.C_Bar.F_nCy)

            FORM_Set_Combo_Select_Item(.cboFi_Bar_Main, P1.C_Bar.B_Fi_Main)
            If P1.C_Bar.D_Fi_Use_Sub Then
                .chkBar_Add.Checked = True
                FORM_Set_Combo_Select_Item(.cboFi_Bar_Add, P1.C_Bar.C_Fi_Sub)
            Else
                .chkBar_Add.Checked = False
            End If
            .lblBar_Num.Text = Return_Tong_Hop_So_Luong_Thep_Doc(SYS_Current_Column_ID, SYS_Current_GStory_ID)
            .lblBar_As.Text = Math.Round(Return_Tong_Hop_Dien_Tich_Thep_Doc(SYS_Current_Column_ID, SYS_Current_GStory_ID), 2)
            ' This reads back the As rounded to 2 places from the label and divides it by Cx times
            ' Cy, scaled by 10000. As 12.57 with a 300 by 300 section gives 12.57 / 90000 * 10000
            ' = 1.4 %.
            Dim t1 As Double = Math.Round(CDbl(.lblBar_As.Text) / P1.B_Section.A_Cx / P1.B_Section.B_Cy * 10000, 2)
            .lblBar_Muy.Text = CStr(t1) & " %"
            '=====Thep dai
            FORM_Set_Combo_Select_Item(.cboFi_STI_Main, P1.D_Stirrup.A_Fi_Main)
            FORM_Set_Combo_Select_Item(.cboFi_STI_Add, P1.D_Stirrup.E_Sub_Fi)
            Draw_Detail_Section(SYS_Current_Column_ID, SYS_Current_GStory_ID)
        End With
        Dim ii As Integer, k As Integer

        ' Row 0 of each array receives a copy of the selected column for every story group. Only
        ' the stirrup entries up to G_Sub_Nx and H_Sub_Ny are copied, so deeper entries in row 0
        ' keep older values.
        For ii = 1 To Data_Story_Group_Num
            Data_Column_Properties_List(0, ii) = Data_Column_Properties_List(SYS_Current_Column_ID, ii)
            For k = 1 To Data_Column_Properties_List(SYS_Current_Column_ID, ii).D_Stirrup.G_Sub_Nx
                Data_Column_Stirrup_X_List(0, ii, k) = Data_Column_Stirrup_X_List(SYS_Current_Column_ID, ii, k)
            Next
            For k = 1 To Data_Column_Properties_List(SYS_Current_Column_ID, ii).D_Stirrup.H_Sub_Ny
                Data_Column_Stirrup_Y_List(0, ii, k) = Data_Column_Stirrup_Y_List(SYS_Current_Column_ID, ii, k)
            Next
        Next
        SYS_Load_File_Status = False
        frmColumn_Detail.ShowDialog()
    End Sub
    Private Sub picModel_MouseMove(sender As Object, e As MouseEventArgs) Handles picModel.MouseMove
        If (Data_Column_Num = 0 Or Data_Story_Num = 0) Then Exit Sub
        ' Pixel position is mapped to grid cells. Columns count from the left starting at
        ' SYS_General_Model_Col_Start_ID, and story groups count from the bottom.
        Dim TopY As Decimal = SYS_FRAME_GENERAL_TOP
        Dim BottomY As Decimal = picModel.Height - SYS_FRAME_GENERAL_BOTTOM
        Dim dx As Decimal = SYS_FRAME_GENERAL_DX
        ' The height between the frame top and bottom, less Y1, is split evenly among the story
        ' groups.
        Dim dy As Decimal = (BottomY - TopY - SYS_FRAME_GENERAL_Y1) / Data_Story_Group_Num

        ''===Current
        SYS_Current_Column_ID = Int((e.X - SYS_FRAME_GENERAL_LEFT - SYS_FRAME_GENERAL_X1) / dx) + SYS_General_Model_Col_Start_ID
        SYS_Current_GStory_ID = Int((BottomY - SYS_FRAME_GENERAL_Y1 - e.Y) / dy) + 1
        ' The model is redrawn on every move so the highlighted cell follows the pointer.
        Draw_General_Model()
    End Sub
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        'Lấy thông số về chiều dài và chiều rộng của màn hình
        Dim wScreen As Integer = SystemInformation.VirtualScreen.Width
        Dim hScreen As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            'Tính toán vị trí mới của form
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim dPnt As Point = Point.Add(dragForm, New Size(dif))
            'Nếu form vượt quá bên trái màn hình thì
            If dPnt.X < 0 Then
                dPnt.X = 0
            End If
            'Nếu form vượt quá bên trên màn hình thì
            If dPnt.Y < 0 Then
                dPnt.Y = 0
            End If
            'Nếu form vượt quá bên phải màn hình thì
            If dPnt.X + Me.Width > wScreen Then
                dPnt.X = wScreen - Me.Width
            End If
            'Nếu form vượt quá bên dưới màn hình thì
            If dPnt.Y + Me.Height > hScreen Then
                dPnt.Y = hScreen - Me.Height
            End If
            'Thay đổi vị trí của Form
            Me.Location = dPnt
        End If

    End Sub
    ''' <summary>
    ''' Set by Panel1_MouseDown and cleared by Panel1_MouseUp. While it is True, Panel1_MouseMove
    ''' moves the form.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    'Thực hiện lệnh Đóng chương trình
    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    Private Sub btnXemLich_Click(sender As Object, e As EventArgs) Handles btnXemLich.Click
        ' A new project is made when there are no story groups, so the combo below gets at least
        ' one item. Setting SelectedIndex to 0 needs one.
        If Data_Story_Group_Num = 0 Then
            Project_New()
        End If

        With frmColumn_Add.cboStory_Start

            .Items.Clear()
            Dim i As Integer, j As Integer
            For j = 1 To Data_Story_Group_Num
                ' Each entry is the label of the story that starts a group, so combo index j-1
                ' matches story group j.
                i = Data_Story_Group_List(j).A_Story_Start
                .Items.Add(Data_Story_List(i).A_Label.Trim)
            Next

            .SelectedIndex = 0
        End With
        frmColumn_Add.ShowDialog()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Project_New()
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' The 1-based list position is used directly as the index into Data_Column_List, so the
        ' list order must match the array order.
        Dim K1 As Integer = lstColumn.SelectedIndex + 1
        If K1 < 1 Then Exit Sub
        If MsgBox("Bạn muốn xóa cột: " & Data_Column_List(K1).A_Label.Trim & " ?", vbOKCancel + vbQuestion, "Xac minh:") = vbCancel Then Exit Sub
        ' Every later column moves up one row, overwriting K1. The old last row stays as a copy
        ' but falls outside Data_Column_Num after the decrement.
        For i = K1 To (Data_Column_Num - 1)
            Data_Column_List(i) = Data_Column_List(i + 1)
            For j = 1 To Data_Story_Group_Num
                Data_Column_Properties_List(i, j) = Data_Column_Properties_List(i + 1, j)
                For k = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_X_List(i, j, k) = Data_Column_Stirrup_X_List(i + 1, j, k)
                Next
                For k = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_Y_List(i, j, k) = Data_Column_Stirrup_Y_List(i + 1, j, k)
                Next
            Next
        Next
        Data_Column_Num -= 1
        Draw_General_Model()

        Relist_Column_List()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Project_Open()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Project_Save()
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Project_Save_As()
    End Sub
    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click
        With frmStory_Group.lstStory
            Dim i As Integer, j As Integer
            .Items.Clear()
            For i = 1 To Data_Story_Num
                .Items.Add(Data_Story_List(i).A_Label.Trim)
                For j = 1 To Data_Story_Group_Num
                    If Data_Story_Group_List(j).A_Story_Start = i Then
                        ' Stories are 1-based and list items 0-based. A story is checked when it
                        ' starts any story group.
                        .SetItemChecked(i - 1, True)
                        Exit For
                    End If
                Next
            Next i
        End With
        frmStory_Group.ShowDialog()
    End Sub
    ''' <summary>
    ''' This is a second handler for picModel.MouseMove, so each move also runs picModel_MouseMove,
    ''' which redraws the model.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles picModel.MouseMove

        ' Kiểm tra xem người dùng đã nhấn nút trái của chuột hay chưa
        If e.Button = MouseButtons.Left Then
            ' Vẽ đường chữ thập tại vị trí hiện tại của con trỏ chuột
            DrawCrosshair(e.Location)
        Else
            ' Tô đen điểm hiện tại
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    ' Vẽ đường chữ thập tại vị trí được truyền vào
    Private Sub DrawCrosshair(location As Point)
        ' Drawing through CreateGraphics is not kept. The white clear wipes the model, and the
        ' next Paint or redraw replaces this cross.
        Using g As Graphics = Me.picModel.CreateGraphics()
            g.Clear(Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub
    ' Cập nhật con trỏ chuột và vẽ lại đường chữ thập dựa trên vị trí hiện tại của con trỏ chuột
    Private Sub UpdateCrosshairPosition(location As Point)
        If Me.picModel.ClientRectangle.Contains(location) Then
            Me.picModel.Cursor = Cursors.Cross
            ' Đặt con trỏ chuột khi di chuyển vào picModel
            Me.picModel.Invalidate()
            Me.lastMousePosition = location
            ' Lưu vị trí hiện tại của con trỏ chuột
        Else
            Me.picModel.Cursor = Cursors.Default    ' Đặt lại con trỏ chuột khi di chuyển ra ngoài picModel
        End If
    End Sub
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles picModel.Paint
        ' Kiểm tra xem lastMousePosition đã được khởi tạo hay chưa
        If Not lastMousePosition = Point.Empty Then
            ' Vẽ đường chữ thập tại vị trí trước đó của con trỏ chuột
            e.Graphics.DrawLine(Pens.White, Me.lastMousePosition.X - 2000, Me.lastMousePosition.Y, Me.lastMousePosition.X + 2000, Me.lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, Me.lastMousePosition.X, Me.lastMousePosition.Y - 2000, Me.lastMousePosition.X, Me.lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' Written by UpdateCrosshairPosition and read by Picture_2_Paint.
    ''' </summary>
    Private lastMousePosition As Point    ' Vị trí trước đó của con trỏ chuột
End Class
