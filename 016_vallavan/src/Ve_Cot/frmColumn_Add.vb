' Provides a dialog that adds a new column, edits the current one, or copies one, across a range
' of story groups, with one grid row per group holding its section size. Picking a start story
' fills the end-story list. Picking an end story then fills grid Data1 with Cx and Cy per group,
' taken from stored values or from fallbacks. The text boxes and apply buttons edit the selected
' row and the rows below it. On OK, the shared AddType chooses the branch that writes the
' module-level column arrays; those arrays grow by copying through temporary arrays, and the grid
' rows are mapped back to stories by offset from the start story.
Namespace Ve_Cot
Public Class frmColumn_Add
    ''' <summary>
    ''' Loads the selected row's Cx and Cy into the text boxes. Setting Text raises the TextChanged
    ''' handlers, which write the same value back into that row and also update the global design
    ''' defaults.
    ''' </summary>
    Private Sub Data1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles Data1.CellClick
        Dim iRow As Integer
        ' Nothing is selected when the click lands on a header or before any row is chosen, so the
        ' handler stops here rather than indexing row 0.
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index
        txtCx.Text = Data1.Item(2, iRow).Value
        txtCy.Text = Data1.Item(3, iRow).Value
    End Sub

    Private Sub Data1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles Data1.CellContentClick
    End Sub

    Private Sub cboStory_Start_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboStory_Start.SelectedIndexChanged
        Dim ID_Start As Integer
        Dim ID_End As Integer
        cboStory_End.Items.Clear()
        ' The end list offers the end story of every group from the chosen start group up to the
        ' last group, so the end can never come before the start.
        ID_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)

        ' Example: with five groups and the start in group 3, the list gets the end labels of
        ' groups 3, 4 and 5.
        For ID = ID_Start To Data_Story_Group_Num
            ID_End = Data_Story_Group_List(ID).B_Story_End
            cboStory_End.Items.Add(Data_Story_List(ID_End).A_Label.Trim)
        Next

        ' Selecting the last entry raises cboStory_End_SelectedIndexChanged, which rebuilds the
        ' grid for the widest range by default.
        cboStory_End.SelectedIndex = cboStory_End.Items.Count - 1
    End Sub


    Private Sub cboStory_End_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboStory_End.SelectedIndexChanged

        Dim Cx, Cy As Object
        Dim ID_Start As Integer
        Dim ID_End As Integer

        ' Both combo labels are turned back into group IDs; the grid row for group ID is ID -
        ' ID_Start throughout this form and in bOK_Click.
        ID_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        ID_End = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)

        'Apply dữ liệu hiện chưa có:

        On Error Resume Next
        ' Example: start group 2 and end group 4 give 3 rows at indexes 0, 1 and 2, and column 0
        ' shows 1, 2 and 3.
        Data1.RowCount = ID_End - ID_Start + 1
        For Story_ID = ID_Start To ID_End
            Data1.Item(0, Story_ID - ID_Start).Value = Story_ID - ID_Start + 1
            Data1.Item(1, Story_ID - ID_Start).Value = Return_Story_Group_Name_by_ID(Story_ID)

            ' When no column is current (ID -1, used for a fresh add), the text box supplies Cx;
            ' otherwise the stored section of that column at this group does. A value below 1
            ' falls back to the text box, and then to the global design default.
            Cx = If(SYS_Current_Column_ID = -1, txtCx.Text, Data_Column_Properties_List(SYS_Current_Column_ID, Story_ID).B_Section.A_Cx)
            If CInt(Cx) < 1 Then
                Cx = txtCx.Text
            End If
            If CInt(Cx) < 1 Then
                Cx = SYS_DESIGN_Column_Cx
            End If

            ' Cy follows the same three-step fallback as Cx: stored section or text box, then text
            ' box, then SYS_DESIGN_Column_Cy.
            Cy = If(SYS_Current_Column_ID = -1, txtCy.Text, Data_Column_Properties_List(SYS_Current_Column_ID, Story_ID).B_Section.B_Cy)
            If CInt(Cy) < 1 Then
                Cy = txtCy.Text
            End If
            If CInt(Cy) < 1 Then
                Cy = SYS_DESIGN_Column_Cy
            End If

            Data1.Item(2, Story_ID - ID_Start).Value = Cx

            Data1.Item(3, Story_ID - ID_Start).Value = Cy
        Next
    End Sub

    ''' <summary>
    ''' Runs on every keystroke and also whenever code sets txtCx.Text. Val reads the leading
    ''' number, so "350" gives 350, while "" or "abc" gives 0 and is refused.
    ''' </summary>
    Private Sub txtCx_TextChanged(sender As Object, e As EventArgs) Handles txtCx.TextChanged
        Dim iRow, Val_cx As Integer
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index

        With txtCx
            Val_cx = Val(.Text)
            If Val_cx <= 0 Then
                MsgBox("Giá trị Cx phải >0 !", MsgBoxStyle.Information, "Thông báo!")
                ' Restoring the row's previous value raises TextChanged again, and that call
                ' re-checks the restored text.
                .Text = Data1.Item(2, iRow).Value
                .SelectAll()
                .Focus()
                Exit Sub
            Else
                Data1.Item(2, iRow).Value = Val_cx
                ' Also becomes the last fallback Cx that cboStory_End_SelectedIndexChanged uses
                ' when a stored or typed value is below 1.
                SYS_DESIGN_Column_Cx = Val_cx
            End If
        End With
    End Sub

    ''' <summary>
    ''' Mirrors txtCx_TextChanged for Cy (grid column 3 and SYS_DESIGN_Column_Cy).
    ''' </summary>
    Private Sub txtCy_TextChanged(sender As Object, e As EventArgs) Handles txtCy.TextChanged
        Dim iRow, Val_cy As Integer
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index

        With txtCy
            Val_cy = Val(.Text)
            If Val_cy <= 0 Then
                MsgBox("Giá trị Cy phải >0 !", MsgBoxStyle.Information, "Thông báo!")
                .Text = Data1.Item(3, iRow).Value
                .SelectAll()
                .Focus()
                Exit Sub
            Else
                Data1.Item(3, iRow).Value = Val_cy
                SYS_DESIGN_Column_Cy = Val_cy
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies both text boxes into the selected row and every row after it, leaving rows above
    ''' unchanged. Example: with 5 rows and row 2 selected, rows 2 to 4 change.
    ''' </summary>
    Private Sub butCx_Apply_Click(sender As Object, e As EventArgs) Handles butCx_Apply.Click
        Dim iRow, i As Integer
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index
        For i = iRow To Data1.RowCount - 1
            Data1.Item(2, i).Value = txtCx.Text
            Data1.Item(3, i).Value = txtCy.Text
        Next
    End Sub

    ''' <summary>
    ''' Like butCx_Apply_Click, but fills only Cy (column 3), from the selected row down.
    ''' </summary>
    Private Sub butCy_Apply_Click(sender As Object, e As EventArgs) Handles butCy_Apply.Click
        Dim iRow, i As Integer
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index
        For i = iRow To Data1.RowCount - 1
            Data1.Item(3, i).Value = txtCy.Text
        Next
    End Sub

    ''' <summary>
    ''' Validates the inputs, then writes the column into the global arrays according to AddType.
    ''' Every failed check exits before DialogResult is set, so the dialog stays open for
    ''' correction.
    ''' </summary>
    Private Sub bOK_Click(sender As Object, e As EventArgs) Handles bOK.Click
        Dim column_col_list(,) As Object

        Debug.Print("AddType=" & AddType)

        Dim NewColumn_Name As String
        NewColumn_Name = txtColumn_Name.Text
        With txtColumn_Name
            ' In Visual Basic, comparing a String to Nothing with = is true for an empty string,
            ' so a name made only of spaces is refused as well.
            If NewColumn_Name = "" Or NewColumn_Name.Trim = Nothing Then
                MsgBox("Tên cột không được để trống !", MsgBoxStyle.Information, "Thông báo!")
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With


        Dim Num0, Num_Story_Start, Num_Story_End, Num_Column_Name As Integer
        ' Val gives 0 for empty or non-numeric text, so such input fails the > 0 check below.
        Num0 = Val(txtColumn_Quantity.Text)
        With txtColumn_Quantity
            If Num0 <= 0 Then
                MsgBox("Số lượng Cột cần > 0 !", MsgBoxStyle.Information, "Thông báo!")
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With


        Num_Story_Start = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        Num_Story_End = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)
        ' In Add and Copy these keep the new range. That makes the E_New test in the Copy branch
        ' False for every story inside the range; the Edit branch replaces them with the column's
        ' stored range.
        Dim Old_Story_Start As Integer = Num_Story_Start
        Dim Old_Story_End As Integer = Num_Story_End


        If AddType = ColumnAddType.Add Then
            'Kiểm tra tên cột đã được dùng hay chưa ?
            If AddType = ColumnAddType.Add Then
                For Num_Column_Name = 1 To Data_Column_Num
                    If UCase(NewColumn_Name) = UCase(Data_Column_List(Num_Column_Name).A_Label.Trim) Then
                        MsgBox("Tên cột đã được sử dụng !", MsgBoxStyle.Information, "Thông báo!")
                        txtColumn_Name.SelectAll()
                        txtColumn_Name.Focus()
                        Exit Sub
                    End If
                Next
            End If

            ' The new column takes index Data_Column_Num. ReDim Preserve keeps entries 1 to N-1,
            ' because only the last (and here only) dimension changes.
            Data_Column_Num = Data_Column_Num + 1
            ReDim Preserve Data_Column_List(Data_Column_Num)
            With Data_Column_List(Data_Column_Num)
                .A_Label = txtColumn_Name.Text
                .B_Story_Start = Num_Story_Start
                .C_Story_End = Num_Story_End
                .D_Quantity = Num0
                .F_Rectangle = Rectangle.Checked
            End With

            'Chuyển data cũ qua mảng trung gian
            ReDim column_col_list(Data_Column_Num, Data_Story_Num)

            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    column_col_list(ix, ist) = (Data_Column_Properties_List(ix, ist))
                Next
            Next

            'Nâng cấp thêm các hàm đã có thêm 1 phần tử
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    Data_Column_Properties_List(ix, ist) = column_col_list(ix, ist)
                Next
            Next

            ' Shrinks the temporary array once its contents are back in the global list.
            ReDim column_col_list(0, 0) 'Giải phóng bộ nhớ sau khi ghi

            Dim i_Start, i_End, iz As Integer
            i_Start = Num_Story_Start
            i_End = Num_Story_End

            ' Grid row iz - Num_Story_Start holds story iz, matching the fill in
            ' cboStory_End_SelectedIndexChanged. Example: start 3 and story 5 read row 2.
            For iz = i_Start To i_End
                With Data_Column_Properties_List(Data_Column_Num, iz)
                    .A_Exist = True
                    .B_Section.A_Cx = Data1.Item(2, iz - Num_Story_Start).Value
                    .B_Section.B_Cy = Data1.Item(3, iz - Num_Story_Start).Value
                    .E_New = True
                End With
            Next

            ' The X and Y stirrup arrays are three-dimensional with the column first, so they grow
            ' by the same out-and-back copy. This temporary array is reused for both.
            Dim column_stirrup_x(,,) As Object
            'Chuyển data cũ qua mảng trung gian
            ReDim column_stirrup_x(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        column_stirrup_x(ix, ist, ind) = Data_Column_Stirrup_X_List(ix, ist, ind)
                    Next
                Next
            Next

            'Nâng cấp thêm các hàm đã có thêm 1 phần tử
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_X_List(ix, ist, ind) = column_stirrup_x(ix, ist, ind)
                    Next
                Next
            Next

            'Chuyển data cũ qua mảng trung gian
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        column_stirrup_x(ix, ist, ind) = Data_Column_Stirrup_Y_List(ix, ist, ind)
                    Next
                Next
            Next

            'Nâng cấp thêm các hàm đã có thêm 1 phần tử
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_Y_List(ix, ist, ind) = column_stirrup_x(ix, ist, ind)
                    Next
                Next
            Next

            ReDim column_stirrup_x(0, 0, 0) 'Giải phóng bộ nhớ sau khi ghi

            ' Runs only after every per-column array has been resized, so the new index is in
            ' bounds for all of them.
            column_AutoDesign_by_ID(Data_Column_Num)

            'Điều chỉnh lại để hiện thị model:
            Dim i_Start0 = Return_Draw_General_Model_Col_Max()
            ' Example: if the function returns 8 and there are now 10 columns, the start ID
            ' becomes 3, and IDs 3 through 10 span 8 entries, ending at the new column.
            If i_Start0 < Data_Column_Num Then SYS_General_Model_Col_Start_ID = Data_Column_Num - i_Start0 + 1
        ElseIf AddType = ColumnAddType.Edit Then
            ' A typed name that matches another column's name is refused. The name lookup ignores
            ' case.
            Dim Current_Col_ID As Integer = SYS_Current_Column_ID

            ' The column being edited is skipped, so keeping its own name is allowed.
            For Num_Column_Name = 1 To Data_Column_Num
                If Num_Column_Name <> Current_Col_ID And UCase(NewColumn_Name) = UCase(Data_Column_List(Num_Column_Name).A_Label.Trim) Then
                    MsgBox("Tên cột đã được sử dụng !", MsgBoxStyle.Information, "Thông báo!")
                    txtColumn_Name.SelectAll()
                    txtColumn_Name.Focus()
                    Exit Sub
                End If
            Next

            With Data_Column_List(Current_Col_ID)
                ' The old range is read before the assignments below overwrite it, because E_New
                ' depends on it.
                Old_Story_Start = .B_Story_Start
                Old_Story_End = .C_Story_End

                Debug.Print("Old_Story_Start/Old_Story_End=" & Old_Story_Start & "/" & Old_Story_End _
                & " Story_Start/Story_End=" & Num_Story_Start & "/" &
                             "&" & Num_Story_End)

                .A_Label = txtColumn_Name.Text
                .B_Story_Start = Num_Story_Start
                .C_Story_End = Num_Story_End
                .D_Quantity = Num0
                .F_Rectangle = Rectangle.Checked
            End With

            ' Stories inside the new range take the grid values and exist; all others are marked
            ' as not existing. E_New is True only for stories outside the old range. Example: old
            ' range 2 to 4 and new range 1 to 4 mark story 1 as new and stories 2 to 4 as not new.
            For jj = 0 To Data_Story_Num
                If jj >= Num_Story_Start And jj <= Num_Story_End Then
                    With Data_Column_Properties_List(Current_Col_ID, jj)
                        .A_Exist = True
                        .B_Section.A_Cx = Data1.Item(2, jj - Num_Story_Start).Value
                        .B_Section.B_Cy = Data1.Item(3, jj - Num_Story_Start).Value
                        .E_New = (jj < Old_Story_Start) Or (jj > Old_Story_End)

                    End With
                Else
                    Data_Column_Properties_List(Current_Col_ID, jj).A_Exist = False
                End If
            Next

            ' Redesigns the edited column after its range and sections change.
            column_AutoDesign_by_ID(Current_Col_ID)

            ' Same start-ID adjustment as in the Add branch.
            Dim i = Return_Draw_General_Model_Col_Max()
            If i < Data_Column_Num Then SYS_General_Model_Col_Start_ID = Data_Column_Num - i + 1

        ElseIf AddType = ColumnAddType.Copy Then

            Dim column_stirrup_x(,,) As Object
            ' The source column whose properties and stirrups are copied starts as the current
            ' column.
            Dim Current_Col_ID As Integer = SYS_Current_Column_ID

            For Num_Column_Name = 1 To Data_Column_Num
                If UCase(NewColumn_Name) = UCase(Data_Column_List(Num_Column_Name).A_Label.Trim) Then
                    Current_Col_ID = Num_Column_Name
                    Exit For
                End If
            Next

            'Kiểm tra tên cột đã được dùng hay chưa ?
            For Num_Column_Name = 1 To Data_Column_Num
                If UCase(NewColumn_Name) = UCase(Data_Column_List(Num_Column_Name).A_Label.Trim) Then
                    MsgBox("Tên cột đã được sử dụng !", MsgBoxStyle.Information, "Thông báo!")
                    txtColumn_Name.SelectAll()
                    txtColumn_Name.Focus()
                    Exit Sub
                End If
            Next

            ' The copy is appended exactly as in the Add branch, with the label, range, quantity
            ' and shape from the form.
            Data_Column_Num = Data_Column_Num + 1
            ReDim Preserve Data_Column_List(Data_Column_Num)
            With Data_Column_List(Data_Column_Num)
                .A_Label = txtColumn_Name.Text
                .B_Story_Start = Num_Story_Start
                .C_Story_End = Num_Story_End
                .D_Quantity = Num0
                .F_Rectangle = Rectangle.Checked
            End With

            'Chuyển data cũ qua mảng trung gian
            ReDim column_col_list(Data_Column_Num, Data_Story_Num)

            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    column_col_list(ix, ist) = (Data_Column_Properties_List(ix, ist))
                Next
            Next

            'Nâng cấp thêm các hàm đã có thêm 1 phần tử
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    Data_Column_Properties_List(ix, ist) = column_col_list(ix, ist)
                Next
            Next

            ReDim column_col_list(0, 0) 'Giải phóng bộ nhớ sau khi ghi


            ' Each story first takes the whole entry from the source column. Stories in the chosen
            ' range are then overwritten from the grid, and the rest are marked as not existing.
            For [iS] = 0 To Data_Story_Num
                Data_Column_Properties_List(Data_Column_Num, [iS]) = Data_Column_Properties_List(Current_Col_ID, [iS])
                With Data_Column_Properties_List(Data_Column_Num, [iS])
                    If [iS] >= Num_Story_Start And [iS] <= Num_Story_End Then
                        .A_Exist = True
                        .B_Section.A_Cx = Data1.Item(2, [iS] - Num_Story_Start).Value
                        .B_Section.B_Cy = Data1.Item(3, [iS] - Num_Story_Start).Value

                        .E_New = [iS] < Old_Story_Start Or [iS] > Old_Story_End
                    Else
                        Data_Column_Properties_List(Data_Column_Num, [iS]).A_Exist = False
                    End If
                End With
            Next

            ' The temporary array is sized for the enlarged column count, so the source index
            ' stays valid when it is read back below.
            ReDim column_stirrup_x(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            'Chuyển data cũ qua mảng trung gian
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        column_stirrup_x(ix, ist, ind) = Data_Column_Stirrup_X_List(ix, ist, ind)
                    Next
                Next
            Next

            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_X_List(ix, ist, ind) = column_stirrup_x(ix, ist, ind)
                    Next
                Next
            Next

            ' The new column's X stirrups come from the temporary copy at the source index, which
            ' still holds the pre-resize data.
            For ix1 = 1 To Data_Story_Group_Num
                For ind1 = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_X_List(Data_Column_Num, ix1, ind1) = column_stirrup_x(Current_Col_ID, ix1, ind1)
                Next
            Next

            'Chuyển data cũ qua mảng trung gian
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        column_stirrup_x(ix, ist, ind) = Data_Column_Stirrup_Y_List(ix, ist, ind)
                    Next
                Next
            Next

            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            'Put ngược data cũ trở vào
            For ix = 1 To Data_Column_Num - 1
                For ist = 1 To Data_Story_Group_Num
                    For ind = 1 To Stirrup_Max_Num
                        Data_Column_Stirrup_Y_List(ix, ist, ind) = column_stirrup_x(ix, ist, ind)
                    Next
                Next
            Next

            ' Gives the new column the source column's Y stirrups from the refilled temporary
            ' array.
            For ix1 = 1 To Data_Story_Group_Num
                For ind1 = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_Y_List(Data_Column_Num, ix1, ind1) = column_stirrup_x(Current_Col_ID, ix1, ind1)
                Next
            Next

            ReDim column_stirrup_x(0, 0, 0) 'Giải phóng bộ nhớ sau khi ghi

            ' Same start-ID adjustment as in the other branches, so the appended copy falls in
            ' range.
            Dim i = Return_Draw_General_Model_Col_Max()
            If i < Data_Column_Num Then SYS_General_Model_Col_Start_ID = Data_Column_Num - i + 1
        End If

        '==================================
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drag state: MouseDown records the cursor and form positions and raises the flag, and MouseUp
    ''' clears it.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As System.Drawing.Point
    Private dragForm As System.Drawing.Point

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        Me.drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        Me.drag = True
        Me.dragCursor = System.Windows.Forms.Cursor.Position
        Me.dragForm = Me.Location
    End Sub

    ''' <summary>
    ''' Does the same as butCx_Apply_Click, then stores both text values through Regs.Set, each
    ''' under its text box's name.
    ''' </summary>
    Private Sub bApply_Click(sender As Object, e As EventArgs) Handles bApply.Click
        Dim iRow, i As Integer
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        iRow = Data1.SelectedRows(0).Index
        For i = iRow To Data1.RowCount - 1
            Data1.Item(2, i).Value = txtCx.Text
            Data1.Item(3, i).Value = txtCy.Text
        Next
        ' The text box Name is used as the value name, so renaming a control changes where its
        ' value is stored.
        Regs.Set("ByDemands\NT\TKC", txtCx.Name, txtCx.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", txtCy.Name, txtCy.Text, Nothing)
    End Sub

    Private Sub frmColumn_Add_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scales the form by screen DPI and not by font size.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi

        txtCy.Enabled = True
        txtColumn_Quantity.Enabled = True
    End Sub

    ''' <summary>
    ''' Each picture box passes its link variable to OpenShell.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub

    ''' <summary>
    ''' Shared by all four picture boxes. Each MouseEnter stores the box's size before enlarging it,
    ''' and the matching MouseLeave restores that size.
    ''' </summary>
    Private initialSize As Size

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows the box by 10% in each direction. Example: 40x40 becomes 44x44.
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
    ''' Both shape options call the same routine, so the grid and labels follow whichever option is
    ''' checked.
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
    ''' Shared across all instances, so a caller sets it before showing the form. It keeps its last
    ''' value for the next time the form opens.
    ''' </summary>
    Public Shared Property AddType As ColumnAddType = ColumnAddType.Add

    ''' <summary>
    ''' A rectangular section shows the Cy label, text box and grid column. Otherwise they are
    ''' hidden and Cx is labelled as a diameter.
    ''' </summary>
    Public Sub ChangeStyleColumn()
        Dim Rect As Boolean = Rectangle.Checked
        lbCy.Visible = Rect
        txtCy.Visible = Rect

        clCx.HeaderText = If(Rect, "Cạnh Cx (mm)", "Đường kính (mm)")
        lbCx.Text = If(Rect, "Rộng cạnh Cx (mm)", "Đường kính (mm)")
        clCy.Visible = Rect
    End Sub
End Class
End Namespace
