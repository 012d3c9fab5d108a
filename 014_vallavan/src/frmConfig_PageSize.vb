''' <summary>
''' Edits the shared page-size table held in SYS_Config_Page_Size with its count
''' SYS_Config_Page_Num, which is 1-based while the list box is 0-based, so handlers add 1 to
''' SelectedIndex. Choosing a list row copies that entry into the text boxes, and Add, Modify and
''' Delete change the table in place and then rebuild the list with Relist_Page_Size. Add and Modify
''' first validate the fields and scan for a duplicate trimmed name. OK calls Config_Save_Page_Size,
''' while Cancel calls Config_Load_Page_Size instead.
''' </summary>
Public Class frmConfig_PageSize

    ''' <summary>
    ''' Rebuilds the list from slots 1 through the count, so list row k shows slot k+1; clearing the
    ''' items also drops the current selection.
    ''' </summary>
    Public Sub Relist_Page_Size()
        lstPageSize.Items.Clear()
        Dim i As Integer
        For i = 1 To SYS_Config_Page_Num
            lstPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
        Next
    End Sub

    ''' <summary>
    ''' Reports through the ByRef flag; fields are checked as name, width, height, and only the
    ''' first failure is shown and focused.
    ''' </summary>
    Public Sub Check_Null_Value_TextBox(ByRef Check_Done As Boolean)
        'Check for Null Value !
        If txtPageSize.Text.Trim = vbNullString Then
            MsgBox("Tên khổ giấy không được để trống !", vbInformation, "Thông báo!")
            txtPageSize.Focus()
            Check_Done = False
        ElseIf CInt(Val(txtSizeWidth.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", vbInformation, "Thông báo!")
            txtSizeWidth.SelectAll()
            txtSizeWidth.Focus()
            Check_Done = False
        ElseIf CInt(Val(txtSizeHeight.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", vbInformation, "Thông báo!")
            txtSizeHeight.SelectAll()
            txtSizeHeight.Focus()
            Check_Done = False
        Else
            Check_Done = True
        End If
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click
        Config_Save_Page_Size()
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        Config_Load_Page_Size()
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub lstPageSize_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstPageSize.SelectedIndexChanged
        Dim Chon As Integer
        Chon = lstPageSize.SelectedIndex + 1
        ' With no selection SelectedIndex is -1, giving 0 here; this also happens when
        ' Relist_Page_Size clears the list.
        If Chon < 1 Then Exit Sub
        txtPageSize.Text = SYS_Config_Page_Size(Chon).A_Label.Trim
        txtSizeWidth.Text = SYS_Config_Page_Size(Chon).B_Width
        txtSizeHeight.Text = SYS_Config_Page_Size(Chon).C_Height
    End Sub

    Private Sub butDel_Click(sender As System.Object, e As System.EventArgs) Handles butDel.Click
        ' Keeps at least one page size in the table.
        If SYS_Config_Page_Num = 1 Then
            MsgBox("Cần có tối thiểu 1 khổ giấy !", vbInformation, "Thông báo!")
            Exit Sub
        End If
        Dim Chon As Integer
        Chon = lstPageSize.SelectedIndex + 1
        If Chon < 1 Then Exit Sub
        Dim i As Integer
        ' Shifts later entries down one slot: with three entries, deleting row 2 copies slot 3
        ' into slot 2 and the count becomes 2.
        For i = Chon To SYS_Config_Page_Num - 1
            SYS_Config_Page_Size(i) = SYS_Config_Page_Size(i + 1)
        Next
        SYS_Config_Page_Num = SYS_Config_Page_Num - 1
        Relist_Page_Size()
    End Sub

    Private Sub butAdd_Click(sender As System.Object, e As System.EventArgs) Handles butAdd.Click
        Dim Check_Done As Boolean
        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub
        Dim Chon As String
        Chon = txtPageSize.Text
        Dim i As Integer
        'Check for data duplicated !
        For i = 1 To SYS_Config_Page_Num
            ' Names are compared trimmed, yet the untrimmed text is stored.
            If Chon.Trim = SYS_Config_Page_Size(i).A_Label.Trim Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next
        SYS_Config_Page_Num = SYS_Config_Page_Num + 1
        SYS_Config_Page_Size(SYS_Config_Page_Num).A_Label = Chon
        SYS_Config_Page_Size(SYS_Config_Page_Num).B_Width = Val(txtSizeWidth.Text)
        SYS_Config_Page_Size(SYS_Config_Page_Num).C_Height = Val(txtSizeHeight.Text)
        Relist_Page_Size()
    End Sub

    Private Sub butMod_Click(sender As System.Object, e As System.EventArgs) Handles butMod.Click
        Dim Chon As Integer
        Chon = lstPageSize.SelectedIndex + 1
        If Chon < 1 Then Exit Sub
        Dim Check_Done As Boolean
        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub
        Dim SpNew As String
        SpNew = txtPageSize.Text
        Dim i As Integer
        'Check for data duplicated !
        For i = 1 To SYS_Config_Page_Num
            ' Skipping the edited entry's own slot lets it keep its current name.
            If SpNew.Trim = SYS_Config_Page_Size(i).A_Label.Trim And i <> Chon Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next
        SYS_Config_Page_Size(Chon).A_Label = SpNew
        SYS_Config_Page_Size(Chon).B_Width = Val(txtSizeWidth.Text)
        SYS_Config_Page_Size(Chon).C_Height = Val(txtSizeHeight.Text)
        Relist_Page_Size()
    End Sub

End Class
