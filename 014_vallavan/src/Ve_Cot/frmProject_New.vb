' Turns the typed story count, story height and beam height into the shared story, story-group and
' column arrays for a new project. Both number boxes reset to a positive value on zero or negative
' input unless SYS_Load_File_Status is set. The two project buttons build the data through
' Story_Data_Uniform, and the Panel1 handlers move the form with the mouse within the virtual
' screen.
Imports System.Drawing.Color
Namespace Ve_Cot
Public Class frmProject_New
    ''' <summary>
    ''' Shared by the Panel1 handlers: set on MouseDown, cleared on MouseUp, with cursor and form
    ''' positions captured at press time.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    ' Form Control
    '----------------------------------------------------------------------------------------
    Private Sub frmProject_New_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        txtStory_num.Text = Regs.Get("ObveRia\NT\TKC", txtStory_num.Name, 5, Nothing)
        ' Attached after the text is set, so the loaded value is not validated; the parameterless
        ' handler binds through relaxed delegate conversion.
        AddHandler txtStory_num.TextChanged, AddressOf Me.txtStory_num_TextChanged
    End Sub
    Private Sub Form_Control()
        If radStory_Uniform.Checked Then
        Else
        End If
    End Sub

    ' Radio Button & Button & Form
    '----------------------------------------------------------------------------------------
    Private Sub radStory_Uniform_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radStory_Uniform.CheckedChanged
        Call Form_Control()
    End Sub
    Private Sub radStory_Mod_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radStory_Mod.CheckedChanged
        Call Form_Control()
    End Sub

    Private Sub txtStory_num_TextChanged()
        If SYS_Load_File_Status = True Then Exit Sub
        With txtStory_num
            ' Val reads the leading number and the Integer conversion rounds it, so "abc" or "0.4"
            ' give 0 and trigger the reset, while "2.7" gives 3.
            Dim Value As Integer = Val(.Text)
            If Value <= 0 Then
                MsgBox("Số tầng phải > 0", MsgBoxStyle.Information, "Thong norlazo")
                ' Setting the text raises TextChanged again, but 3 passes the check, so it does
                ' not loop.
                .Text = 3
                .SelectAll()
            Else

            End If
        End With
    End Sub

    Private Sub txtStory_Height_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtStory_Height.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtStory_Height
            Dim Value As Integer = Val(.Text)
            If Value <= 0 Then
                MsgBox("Chiều cao tầng phải > 0", MsgBoxStyle.Information, "Thong norlazo")
                ' Same pattern as the story count; 3900 passes on the re-raised event.
                .Text = 3900
                .SelectAll()
            Else

            End If
        End With
    End Sub

    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs)
        Call Draw_General_Model()
        Me.Close()
    End Sub

    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized

    End Sub

    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)

        Dim cx As Integer = SystemInformation.VirtualScreen.Width
        Dim cy As Integer = SystemInformation.VirtualScreen.Height

        If drag = True Then
            ' The cursor's movement since the press is added to the form's start position: start
            ' (100,100), cursor from (500,300) to (450,320) gives (50,120).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))

            Dim dragF As Point = Point.Add(dragForm, New Size(dif))

            If dragF.X < 0 Then dragF.X = 0
            If dragF.Y < 0 Then dragF.Y = 0

            ' With cx 1920 and width 400, X is capped at 1520.
            If dragF.X + Me.Width > cx Then dragF.X = cx - Me.Width
            If dragF.Y + Me.Height > cy Then dragF.Y = cy - Me.Height

            Me.Location = dragF
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub bNewProject_Click(sender As System.Object, e As System.EventArgs) Handles bNewProject.Click
        ' The button's DialogResult closes the form after this runs. The stories are built from
        ' the typed count and height (the detail editor closes this form itself).
        Call Story_Data_Uniform()
    End Sub

    Private Sub bEditDetailStory_Click(sender As System.Object, e As System.EventArgs) Handles bEditDetailStory.Click
        Call Story_Data_Uniform()
        radStory_Mod.Checked = True

        FRMS.frmMain.frmStory_Mod.Relist_Story_Table(0)
        ' OK passes the result on and closes this form; cancel zeroes the story count but leaves
        ' the rebuilt arrays in place.
        If FRMS.frmMain.frmStory_Mod.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Data_Story_Num = 0
        End If

    End Sub

    '   ---------------------------------------------------
    ' Story_Data_Uniform
    Public Sub Story_Data_Uniform()
        Data_Story_Num = Val(txtStory_num.Text)
        ' ReDim without Preserve drops earlier stories; slots 0..N exist, but only 1..N are
        ' filled.
        ReDim Data_Story_List(Data_Story_Num)
        For i As Integer = 1 To Data_Story_Num
            With Data_Story_List(i)
                .A_Label = i
                .B_Height = Val(txtStory_Height.Text)
                ' Cumulative level: a height of 3900 gives 3.9 for story 1 and 7.8 for story 2.
                .C_Level = i * .B_Height / 1000
                .D_Beam = Val(txtBeam_Height.Text)
            End With
        Next
        Data_Story_Group_Num = Data_Story_Num
        ReDim Data_Story_Group_List(Data_Story_Group_Num)
        For i As Integer = 1 To Data_Story_Num
            Data_Story_Group_List(i).A_Story_Start = i
            Data_Story_Group_List(i).B_Story_End = i
        Next

        ' Column arrays are re-sized to the new story count, which clears earlier column data.
        ReDim Data_Column_Properties_List(0, Data_Story_Num)
        ReDim Data_Column_Stirrup_X_List(0, Data_Story_Num, Stirrup_Max_Num)
        ReDim Data_Column_Stirrup_Y_List(0, Data_Story_Num, Stirrup_Max_Num)


    End Sub

    '   ---------------------------------------------------
End Class
End Namespace
