' Dialog that adds, edits or copies a column definition in the shared project arrays, with section
' sizes per story group entered in the grid Data1. Choosing a start story fills the end-story
' list, and choosing an end story rebuilds Data1 with one row per story group. Each row is seeded
' from the current column, the text boxes or the design defaults. Clicking a row loads its Cx/Cy
' into the text boxes, whose change handlers write back into that row and into the shared design
' defaults. bOK_Click checks the name and quantity, then, depending on AddType, appends or
' rewrites entries in Data_Column_List, Data_Column_Properties_List and both stirrup arrays before
' closing with OK.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace Ve_Cot
Public Class frmColumn_Add
    ''' <summary>
    ''' Picks which branch bOK_Click runs (Add, Edit or Copy). Because it is Shared, the caller sets
    ''' it before showing the form, and the value carries over to later instances until it is
    ''' changed again.
    ''' </summary>
    Public Shared Property AddType As ColumnAddType = ColumnAddType.Add

    ''' <summary>
    ''' Set on mouse-down over Panel1 along with the cursor's screen position and the form's
    ''' location at that moment; cleared again on mouse-up.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point

    ''' <summary>
    ''' Grid columns are 0 = row number, 1 = story group name, 2 = Cx, 3 = Cy. Writing the text
    ''' boxes raises their TextChanged handlers, which push the same values back into this row and
    ''' into the design defaults.
    ''' </summary>
    Private Sub Data1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Data1.CellClick
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n As Integer = Data1.SelectedRows(0).Index
        txtCx.Text = Data1.Item(2, n).Value
        txtCy.Text = Data1.Item(3, n).Value
    End Sub
    Private Sub Data1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Data1.CellContentClick

    End Sub
    ''' <summary>
    ''' Lists the end-story label of every group from the chosen start group through the last one,
    ''' so the end can never come before the start.
    ''' </summary>
    Private Sub cboStory_Start_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStory_Start.SelectedIndexChanged
        cboStory_End.Items.Clear()
        Dim i_Start As Integer
        i_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        For i = i_Start To Data_Story_Group_Num
            Dim s_End As Integer = Data_Story_Group_List(i).B_Story_End
            cboStory_End.Items.Add(Data_Story_List(s_End).A_Label.Trim)
        Next
        ' Selecting the last item changes the index from -1 after Clear, which raises
        ' cboStory_End_SelectedIndexChanged and rebuilds the grid. If the list is empty, the index
        ' is set to -1.
        cboStory_End.SelectedIndex = cboStory_End.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Rebuilds Data1 with one row per story group from the start group to the end group. Row r
    ''' holds group i_Start + r.
    ''' </summary>
    Private Sub cboStory_End_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStory_End.SelectedIndexChanged
        Dim i_Start, i_End As Integer
        i_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        i_End = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)

        ' From here on, any statement that throws, such as CInt on non-numeric text, is skipped
        ' and the loop goes on with the next statement.
        On Error Resume Next
        Data1.RowCount = (i_End - i_Start) + 1
        For i = i_Start To i_End
            Data1.Item(0, i - i_Start).Value = (i - i_Start + 1)
            Data1.Item(1, i - i_Start).Value = Return_Story_Group_Name_by_ID(i)

            Dim cx As Object

            ' Fallback chain: the current column's stored Cx, or the text box when no column is
            ' current (ID -1). If that is below 1, the text box is used; if that is still below 1,
            ' SYS_DESIGN_Column_Cx is used. Example: stored 0 with txtCx "300" gives 300; stored 0
            ' with txtCx "0" gives the design default.
            cx = If(SYS_Current_Column_ID = -1, txtCx.Text, CObj(Data_Column_Properties_List(SYS_Current_Column_ID, i).B_Section.A_Cx))
            If CInt(cx) < 1 Then cx = txtCx.Text
            If CInt(cx) < 1 Then cx = SYS_DESIGN_Column_Cx

            Dim cy As Object
            ' Same three-step fallback for Cy, ending at SYS_DESIGN_Column_Cy.
            cy = If(SYS_Current_Column_ID = -1, txtCy.Text, CObj(Data_Column_Properties_List(SYS_Current_Column_ID, i).B_Section.B_Cy))
            If CInt(cy) < 1 Then cy = txtCy.Text
            If CInt(cy) < 1 Then cy = SYS_DESIGN_Column_Cy

            Data1.Item(2, i - i_Start).Value = cx
            Data1.Item(3, i - i_Start).Value = cy
        Next
    End Sub

    ''' <summary>
    ''' Runs on every keystroke. Val reads the leading number, so "25a" gives 25 and an empty box
    ''' gives 0.
    ''' </summary>
    Private Sub txtCx_TextChanged(sender As Object, e As EventArgs) Handles txtCx.TextChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n As Integer = Data1.SelectedRows(0).Index

        With txtCx
            Dim v As Integer
            v = Val(.Text)
            ' A non-positive value puts back the row's current Cx, which raises this handler again
            ' with that value.
            If v <= 0 Then MsgBox("Giá trị Cx phải >0 !", vbInformation + vbOKOnly, "Thông báo!") : .Text = Data1.Item(2, n).Value : .SelectAll() : .Focus() : Exit Sub
            Data1.Item(2, n).Value = v
            ' Becomes the last fallback for Cx when the grid is next rebuilt.
            SYS_DESIGN_Column_Cx = v
        End With
    End Sub

    Private Sub txtCy_TextChanged(sender As Object, e As EventArgs) Handles txtCy.TextChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n As Integer = Data1.SelectedRows(0).Index

        With txtCy
            Dim v As Integer
            v = Val(.Text)
            If v <= 0 Then MsgBox("Giá trị Cy phải >0 !", vbInformation + vbOKOnly, "Thông báo!") : .Text = Data1.Item(3, n).Value : .SelectAll() : .Focus() : Exit Sub
            Data1.Item(3, n).Value = v
            SYS_DESIGN_Column_Cy = v
        End With
    End Sub
    ''' <summary>
    ''' Fills both Cx and Cy from the selected row down to the last row; rows above the selection
    ''' are left as they are.
    ''' </summary>
    Private Sub butCx_Apply_Click(sender As Object, e As EventArgs) Handles butCx_Apply.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n0 As Integer = Data1.SelectedRows(0).Index

        For i = n0 To Data1.RowCount - 1
            Data1.Item(2, i).Value = txtCx.Text
            Data1.Item(3, i).Value = txtCy.Text
        Next
    End Sub
    ''' <summary>
    ''' Fills only Cy, from the selected row to the end.
    ''' </summary>
    Private Sub butCy_Apply_Click(sender As Object, e As EventArgs) Handles butCy_Apply.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n0 As Integer = Data1.SelectedRows(0).Index

        For i = n0 To Data1.RowCount - 1
            Data1.Item(3, i).Value = txtCy.Text
        Next
    End Sub
    ''' <summary>
    ''' Checks the name and quantity, then changes the shared column arrays according to AddType.
    ''' Every refusal shows a message and exits with the form still open; only the full path sets
    ''' DialogResult OK.
    ''' </summary>
    Private Sub bOK_Click(sender As Object, e As EventArgs) Handles bOK.Click
        Debug.Print("AddType=" & AddType)

        Dim Label0 As String
        Dim Quantity0 As Integer
        Dim i_Start, i_End As Integer

        Label0 = txtColumn_Name.Text

        ' Names that are blank or contain only whitespace are refused.
        If Label0 = "" Or Label0.Trim = vbNullString Then MsgBox("Tên cột không được để trống !", vbInformation + vbOKOnly, "Thông báo!") : txtColumn_Name.SelectAll() : txtColumn_Name.Focus() : Exit Sub

        Quantity0 = Val(txtColumn_Quantity.Text)
        If Quantity0 <= 0 Then MsgBox("Số lượng Cột cần > 0 !", vbInformation + vbOKOnly, "Thông báo!") : txtColumn_Quantity.SelectAll() : txtColumn_Quantity.Focus() : Exit Sub

        ' These are story-group IDs. In the Add and Copy branches the Old_ values stay equal to
        ' them.
        i_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        i_End = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)
        Dim Old_Story_Start As Integer = i_Start
        Dim Old_Story_End As Integer = i_End

        If AddType = ColumnAddType.Add Then
            If AddType = ColumnAddType.Add Then
                ' Case-insensitive check against every stored label after trimming the stored
                ' label; the typed name is compared as typed.
                For i = 1 To Data_Column_Num
                    If UCase(Label0) = UCase(Data_Column_List(i).A_Label.Trim) Then MsgBox("Tên cột đã được sử dụng !", vbInformation + vbOKOnly, "Thông báo!") : txtColumn_Name.SelectAll() : txtColumn_Name.Focus() : Exit Sub
                Next
            End If

            'Update data
            Data_Column_Num = Data_Column_Num + 1
            ' The one-dimensional column list can grow with ReDim Preserve. The 2-D and 3-D arrays
            ' below need their first dimension enlarged, which Preserve cannot do, so they are
            ' copied out to a temporary array and back.
            ReDim Preserve Data_Column_List(Data_Column_Num)
            With Data_Column_List(Data_Column_Num)
                .A_Label = txtColumn_Name.Text
                .B_Story_Start = i_Start
                .C_Story_End = i_End
                .D_Quantity = Quantity0
                .F_Rectangle = Rectangle.Checked
            End With

            'Save Data then redim
            Dim List_temp(,) As Object
            ' Only indexes 1 through Data_Story_Group_Num of each existing column are carried
            ' over. The new column's row starts empty.
            ReDim List_temp(Data_Column_Num, Data_Story_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    List_temp(i, j) = Data_Column_Properties_List(i, j)
                Next
            Next

            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    Data_Column_Properties_List(i, j) = List_temp(i, j)
                Next
            Next
            ReDim List_temp(0, 0)

            ' Only the chosen groups get a section. Grid row i - i_Start holds group i, and each
            ' one is marked as new.
            For i = i_Start To i_End
                With Data_Column_Properties_List(Data_Column_Num, i)
                    .A_Exist = True
                    .B_Section.A_Cx = Data1.Item(2, i - i_Start).Value
                    .B_Section.B_Cy = Data1.Item(3, i - i_Start).Value
                    .E_New = True
                End With
            Next
            Dim List_Stirrup_temp(,,) As Object
            ' Stirrup arrays are kept the same size as the column count. The new column's stirrup
            ' slots are left empty for the auto-design call.
            ReDim List_Stirrup_temp(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        List_Stirrup_temp(i, j, k) = Data_Column_Stirrup_X_List(i, j, k)
                    Next
                Next
            Next
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_X_List(i, j, k) = List_Stirrup_temp(i, j, k)
                    Next
                Next
            Next

            ' The same temporary array is reused for the Y stirrups. Its old X contents for
            ' columns 1..n-1 are fully overwritten here.
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        List_Stirrup_temp(i, j, k) = Data_Column_Stirrup_Y_List(i, j, k)
                    Next
                Next
            Next
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_Y_List(i, j, k) = List_Stirrup_temp(i, j, k)
                    Next
                Next
            Next
            ReDim List_Stirrup_temp(0, 0, 0)

            ' Runs once all arrays have room for the new column's index.
            Call molDesign.Column_AutoDesign_by_ID(Data_Column_Num)

            Dim n As Integer
            ' If the drawn model holds fewer columns than exist, the start ID moves so that
            ' start..Data_Column_Num spans exactly n columns. Example: n = 5 and 8 columns gives
            ' start 4, covering columns 4 to 8.
            n = Return_Draw_General_Model_Col_Max()
            If n < Data_Column_Num Then
                SYS_General_Model_Col_Start_ID = Data_Column_Num - n + 1
            End If
        ElseIf AddType = ColumnAddType.Edit Then
            ' Target is the current column. A typed name that matches another column's label is
            ' refused.
            Dim id_col As Integer
            id_col = SYS_Current_Column_ID
            For i = 1 To Data_Column_Num
                ' Its own current label is skipped, so keeping the same name, or changing only its
                ' case, is allowed.
                If i <> id_col And UCase(Label0) = UCase(Data_Column_List(i).A_Label.Trim) Then MsgBox("Tên cột đã được sử dụng !", vbInformation + vbOKOnly, "Thông báo!") : txtColumn_Name.SelectAll() : txtColumn_Name.Focus() : Exit Sub
            Next

            'Get old story
            With Data_Column_List(id_col)
                Old_Story_Start = .B_Story_Start
                Old_Story_End = .C_Story_End
            End With

            Debug.Print("Old_Story_Start/Old_Story_End=" & Old_Story_Start & "/" & Old_Story_End & " Story_Start/Story_End=" & i_Start & "/" & "&" & i_End)

            'Update new story
            With Data_Column_List(id_col)
                .A_Label = txtColumn_Name.Text
                .B_Story_Start = i_Start
                .C_Story_End = i_End
                .D_Quantity = Quantity0
                .F_Rectangle = Rectangle.Checked
            End With

            'Update story data
            For i_story = 0 To Data_Story_Num
                If (i_story >= i_Start And i_story <= i_End) Then
                    With Data_Column_Properties_List(id_col, i_story)
                        .A_Exist = True
                        .B_Section.A_Cx = Data1.Item(2, i_story - i_Start).Value
                        .B_Section.B_Cy = Data1.Item(3, i_story - i_Start).Value
                        ' E_New is True only for groups that fall outside the old range. Example:
                        ' old 2..4 and new 1..5 marks groups 1 and 5 as new.
                        .E_New = i_story < Old_Story_Start Or i_story > Old_Story_End
                    End With
                Else
                    Data_Column_Properties_List(id_col, i_story).A_Exist = False
                End If
            Next

            Call molDesign.Column_AutoDesign_by_ID(id_col)

            Dim n As Integer
            n = Return_Draw_General_Model_Col_Max()
            If n < Data_Column_Num Then
                SYS_General_Model_Col_Start_ID = Data_Column_Num - n + 1
            End If
        ElseIf AddType = ColumnAddType.Copy Then
            ' The source of the copy is the current column.
            Dim id_col As Integer
            id_col = SYS_Current_Column_ID

            Dim list_temp As Object(,)
            Dim list_Stirrup_temp As Object(,,)
            For i = 1 To Data_Column_Num
                ' If the typed name matches an existing column, the next check refuses it, so
                ' id_col stays the current column whenever the copy goes on.
                If UCase(Label0) = UCase(Data_Column_List(i).A_Label.Trim) Then id_col = i : Exit For
            Next

            For i = 1 To Data_Column_Num
                ' A copy must have a name that no existing column uses, compared
                ' case-insensitively.
                If UCase(Label0) = UCase(Data_Column_List(i).A_Label.Trim) Then MsgBox("Tên cột đã được sử dụng !", vbInformation + vbOKOnly, "Thông báo!") : txtColumn_Name.SelectAll() : txtColumn_Name.Focus() : Exit Sub
            Next

            'Update data 
            Data_Column_Num = Data_Column_Num + 1
            ReDim Preserve Data_Column_List(Data_Column_Num)
            With Data_Column_List(Data_Column_Num)
                .A_Label = txtColumn_Name.Text
                .B_Story_Start = i_Start
                .C_Story_End = i_End
                .D_Quantity = Quantity0
                .F_Rectangle = Rectangle.Checked
            End With

            'Save data then redim
            ReDim list_temp(Data_Column_Num, Data_Story_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    list_temp(i, j) = Data_Column_Properties_List(i, j)
                Next
            Next

            'Copy data from hierarchy
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    Data_Column_Properties_List(i, j) = list_temp(i, j)
                Next
            Next
            ReDim list_temp(0, 0)

            For i_story = 0 To Data_Story_Num
                ' The whole properties entry of the source column is copied for every story first,
                ' so fields not set below come from the source.
                Data_Column_Properties_List(Data_Column_Num, i_story) = Data_Column_Properties_List(id_col, i_story)

                With Data_Column_Properties_List(Data_Column_Num, i_story)
                    If i_story >= i_Start And i_story <= i_End Then
                        .A_Exist = True
                        .B_Section.A_Cx = Data1.Item(2, i_story - i_Start).Value
                        .B_Section.B_Cy = Data1.Item(3, i_story - i_Start).Value
                        ' Old_Story_Start/End still equal i_Start/i_End here, so this comes out
                        ' False for every story in range.
                        .E_New = i_story < Old_Story_Start Or i_story > Old_Story_End
                    Else
                        Data_Column_Properties_List(Data_Column_Num, i_story).A_Exist = False
                    End If
                End With
            Next

            ' Sized for the enlarged column count. Columns 1..n-1 are filled from the X stirrups,
            ' and the copy comes from the source column's slice (id_col is below the new index).
            ReDim list_Stirrup_temp(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            'Save date then redim
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        list_Stirrup_temp(i, j, k) = Data_Column_Stirrup_X_List(i, j, k)
                    Next
                Next
            Next

            'Copy data from hierarchy
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_X_List(i, j, k) = list_Stirrup_temp(i, j, k)
                    Next
                Next
            Next
            For i = 1 To Data_Story_Group_Num
                For k = 1 To Stirrup_Max_Num
                    ' The new column takes the source column's X stirrups for each story group,
                    ' read from the saved copy.
                    Data_Column_Stirrup_X_List(Data_Column_Num, i, k) = list_Stirrup_temp(id_col, i, k)
                Next
            Next


            'Save date then redim
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        list_Stirrup_temp(i, j, k) = Data_Column_Stirrup_Y_List(i, j, k)
                    Next
                Next
            Next

            'Copy data from hierarchy
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            For i = 1 To Data_Column_Num - 1
                For j = 1 To Data_Story_Group_Num
                    For k = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_Y_List(i, j, k) = list_Stirrup_temp(i, j, k)
                    Next
                Next
            Next
            For i = 1 To Data_Story_Group_Num
                For k = 1 To Stirrup_Max_Num
                    ' Same for the Y stirrups, after the temporary array has been refilled with
                    ' the old Y data.
                    Data_Column_Stirrup_Y_List(Data_Column_Num, i, k) = list_Stirrup_temp(id_col, i, k)
                Next
            Next
            ReDim list_Stirrup_temp(0, 0, 0)

            Dim n As Integer
            n = Return_Draw_General_Model_Col_Max()
            If n < Data_Column_Num Then
                SYS_General_Model_Col_Start_ID = Data_Column_Num - n + 1
            End If
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ends the drag that mouse-down started.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        Me.drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Records the starting cursor and form positions so a later move can offset the form by how
    ''' far the cursor has travelled.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        Me.drag = True
        Me.dragCursor = System.Windows.Forms.Cursor.Position
        Me.dragForm = Me.Location
    End Sub

    ''' <summary>
    ''' Copies Cx and Cy from the selected row to the end, like butCx_Apply, and also stores both
    ''' text values through Regs.Set under the text boxes' control names.
    ''' </summary>
    Private Sub bApply_Click(sender As Object, e As EventArgs) Handles bApply.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim n As Integer = Data1.SelectedRows(0).Index

        For i = n To Data1.RowCount - 1
            Data1.Item(2, i).Value = txtCx.Text
            Data1.Item(3, i).Value = txtCy.Text
        Next
        'Lưu lại dữ liệu vào Regedits
        Call Regs.Set("ByDemands\NT\TKC", txtCx.Name, txtCx.Text, Nothing)
        Call Regs.Set("ByDemands\NT\TKC", txtCy.Name, txtCy.Text, Nothing)
    End Sub

    Private Sub frmColumn_Add_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The integer 1 is converted to True.
        txtCy.Enabled = 1
        txtColumn_Quantity.Enabled = 1
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Process.Start opens the link value using the shell's default handler.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

    ''' <summary>
    ''' Holds the original size of whichever link picture the mouse last entered. Leave puts that
    ''' size back.
    ''' </summary>
    Dim initialSize As Size
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows the picture by 10% in each direction. The fractional part is converted to Integer,
        ' so 45 * 0.1 = 4.5 rounds to 4 under banker's rounding.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    ''' <summary>
    ''' Both radio buttons redraw the layout, so the form updates whichever one changes.
    ''' </summary>
    Private Sub Rectangle_CheckedChanged(sender As Object, e As EventArgs) Handles Rectangle.CheckedChanged
        ChangeStyleColumn()
    End Sub

    Private Sub Circle_CheckedChanged(sender As Object, e As EventArgs) Handles Circle.CheckedChanged
        ChangeStyleColumn()
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

    ''' <summary>
    ''' Rectangle shows separate Cx and Cy inputs and columns. Otherwise only Cx stays visible and
    ''' is relabelled as the diameter, and the Cy column is hidden. Any Cy values already present
    ''' stay in the hidden column.
    ''' </summary>
    Public Sub ChangeStyleColumn()
        Dim kiemtra As Boolean
        kiemtra = Rectangle.Checked

        lbCy.Visible = kiemtra
        txtCy.Visible = kiemtra
        clCx.HeaderText = If(kiemtra, "Cạnh Cx (mm)", "Đường kính (mm)")
        lbCx.Text = If(kiemtra, "Rộng cạnh Cx (mm)", "Đường kính (mm)")
        clCy.Visible = kiemtra
    End Sub


End Class
End Namespace
