' Lets the user edit a shared table of named page sizes, held in SYS_Config_Page_Size from index 1
' with its count in SYS_Config_Page_Num. Selecting a list row copies that entry into the three
' text boxes. Add, modify and delete change the shared table directly and then rebuild the list
' from it. Add and modify first pass Check_Null_Value_TextBox and a duplicate-name scan. OK calls
' Config_Save_Page_Size, while Cancel calls Config_Load_Page_Size so that unsaved edits are
' replaced by the loaded configuration.
Partial Public Class frmConfig_PageSize

    Sub Relist_Page_Size()
        Dim i As Integer
        ' Clearing the list drops the current selection, so the text boxes keep showing the last
        ' selected values until another row is chosen.
        lstPageSize.Items.Clear()
        For i = 1 To SYS_Config_Page_Num
            lstPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
        Next i
    End Sub

    ''' <summary>
    ''' Reports through Check_Done rather than a return value, setting it False at the first failing
    ''' field, after a message and focus, and True only when all three checks pass.
    ''' </summary>
    Sub Check_Null_Value_TextBox(ByRef Check_Done As Boolean)
        If txtPageSize.Text.Trim = Nothing Then
            MsgBox("Tên khổ giấy không được để trống !", vbInformation + vbOKOnly, "Thông báo!")
            txtPageSize.Focus()
            Check_Done = False
            Exit Sub
        End If

        ' CInt(Val(...)) turns text such as "abc" into 0 and "0.4" into 0, so both are rejected,
        ' while "12cm" becomes 12 and is accepted.
        If CInt(Val(txtSizeWidth.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", vbInformation + vbOKOnly, "Thông báo!")
            txtSizeWidth.SelectAll()
            txtSizeWidth.Focus()
            Check_Done = False
            Exit Sub
        End If


        If CInt(Val(txtSizeHeight.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", vbInformation + vbOKOnly, "Thông báo!")
            txtSizeHeight.SelectAll()
            txtSizeHeight.Focus()
            Check_Done = False
            Exit Sub
        End If

        Check_Done = True

    End Sub
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Config_Save_Page_Size()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Config_Load_Page_Size()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub lstPageSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPageSize.SelectedIndexChanged
        Dim idx As Integer
        ' List row 0 corresponds to table index 1, and no selection (-1) gives idx 0, which exits.
        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub
        txtPageSize.Text = SYS_Config_Page_Size(idx).A_Label.Trim
        txtSizeWidth.Text = SYS_Config_Page_Size(idx).B_Width
        txtSizeHeight.Text = SYS_Config_Page_Size(idx).C_Height

    End Sub

    Private Sub butDel_Click(sender As Object, e As EventArgs) Handles butDel.Click
        Dim i As Integer
        Dim idx As Integer


        ' Keeps at least one page size in the table.
        If SYS_Config_Page_Num = 1 Then
            MsgBox("Cần có tối thiểu 1 khổ giấy !", vbInformation + vbOKOnly, "Thông báo!")
            Exit Sub
        End If

        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub

        ' Shifts every later entry down one place, so deleting index 2 of 4 moves 3 to 2 and 4 to
        ' 3. The old last slot is left as it was but falls outside the new count.
        For i = idx To SYS_Config_Page_Num - 1
            SYS_Config_Page_Size(i) = SYS_Config_Page_Size(i + 1)
        Next i
        SYS_Config_Page_Num = SYS_Config_Page_Num - 1

        Relist_Page_Size()

    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Dim Check_Done As Boolean
        Dim i As Integer
        Dim Temp_Page As String

        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub

        Temp_Page = txtPageSize.Text

        For i = 1 To SYS_Config_Page_Num
            ' Names are compared after trimming on both sides, but Temp_Page is stored untrimmed.
            If Temp_Page.Trim = SYS_Config_Page_Size(i).A_Label.Trim Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation + vbOKOnly, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next i

        SYS_Config_Page_Num = SYS_Config_Page_Num + 1
        SYS_Config_Page_Size(SYS_Config_Page_Num).A_Label = Temp_Page
        SYS_Config_Page_Size(SYS_Config_Page_Num).B_Width = CInt(Val(txtSizeWidth.Text))
        SYS_Config_Page_Size(SYS_Config_Page_Num).C_Height = CInt(Val(txtSizeHeight.Text))

        Relist_Page_Size()


    End Sub

    Private Sub butMod_Click(sender As Object, e As EventArgs) Handles butMod.Click
        Dim Check_Done As Boolean
        Dim i As Integer
        Dim Temp_Page As String
        Dim idx As Integer


        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub

        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub

        Temp_Page = txtPageSize.Text

        For i = 1 To SYS_Config_Page_Num
            ' The entry being edited is skipped, so saving it under its own name is allowed.
            If Temp_Page.Trim = SYS_Config_Page_Size(i).A_Label.Trim And i <> idx Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation + vbOKOnly, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next i

        SYS_Config_Page_Size(idx).A_Label = Temp_Page
        SYS_Config_Page_Size(idx).B_Width = CInt(Val(txtSizeWidth.Text))
        SYS_Config_Page_Size(idx).C_Height = CInt(Val(txtSizeHeight.Text))

        Relist_Page_Size()

    End Sub
End Class
