' Lets the user edit the shared page-size list held in SYS_Config_Page_Size and
' SYS_Config_Page_Num. The list box mirrors the array, and selecting a row copies its label, width
' and height into the text boxes. Add, Modify and Delete validate the boxes, change the shared
' array directly and then rebuild the list. Because edits reach shared state at once, OK writes
' them to the file with Config_Save_Page_Size, while Cancel throws them away by reloading the file
' with Config_Load_Page_Size.
Imports vallavan.Ve_Cot.mdlPaperSizes
Namespace Ve_Cot
Public Class frmConfig_PageSize

    ''' <summary>
    ''' Rebuilds the list from array slots 1 to SYS_Config_Page_Num, so list row i always shows slot
    ''' i + 1; the other handlers rely on that offset.
    ''' </summary>
    Sub Relist_Page_Size()
        Dim Num As Integer
        lstPageSize.Items.Clear()

        Num = SYS_Config_Page_Num
        For n As Integer = 1 To Num
            lstPageSize.Items.Add(SYS_Config_Page_Size(n).A_Label.Trim)
        Next

    End Sub


    ''' <summary>
    ''' Reports through Check_Done whether the name is non-blank and both sizes are positive,
    ''' stopping at the first failing box and focusing it. Sizes go through Val then CInt, so
    ''' "12abc" counts as 12, while "abc" gives 0 and "0.4" rounds to 0, and both of those are
    ''' rejected.
    ''' </summary>
    Sub Check_Null_Value_TextBox(ByRef Check_Done As Boolean)
        If txtPageSize.Text.Trim = Nothing Then
            MsgBox("Tên khổ giấy không được để trống !", vbInformation + vbOKOnly, "Thông báo!")
            txtPageSize.Focus()
            Check_Done = False
            Exit Sub
        End If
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

        ' With no row selected SelectedIndex is -1, which gives idx 0 and an early exit.
        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub

        txtPageSize.Text = SYS_Config_Page_Size(idx).A_Label.Trim
        txtSizeWidth.Text = SYS_Config_Page_Size(idx).B_Width
        txtSizeHeight.Text = SYS_Config_Page_Size(idx).C_Height

    End Sub

    Private Sub butDel_Click(sender As Object, e As EventArgs) Handles butDel.Click
        Dim idx As Integer, Num As Integer

        Num = SYS_Config_Page_Num
        If Num = 1 Then
            MsgBox("Cần có tối thiểu 1 khổ giấy !", vbInformation + vbOKOnly, "Thông báo!")
            Exit Sub
        End If

        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub


        ' Thực hiện xóa...
        For n As Integer = idx To Num - 1
            ' Shifts each later entry down one slot over the deleted one. For example, with 3
            ' entries and row 2 selected, slot 2 takes slot 3 and the count drops to 2, so slot 3
            ' lies outside the count.
            SYS_Config_Page_Size(n) = SYS_Config_Page_Size(n + 1)
        Next
        SYS_Config_Page_Num = SYS_Config_Page_Num - 1

        Call Relist_Page_Size()

    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Dim Check_Done As Boolean
        Dim str As String

        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then
            Exit Sub
        End If

        ' kiểm tra tên đã tồn tại hay chưa....

        str = txtPageSize.Text

        ' Names are compared after trimming both sides, so " A4" matches "A4", but the typed text
        ' is stored untrimmed.
        For n As Integer = 1 To SYS_Config_Page_Num
            If str.Trim = SYS_Config_Page_Size(n).A_Label.Trim Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation + vbOKOnly, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next


        ' Thực hiện add....
        SYS_Config_Page_Num = SYS_Config_Page_Num + 1

        SYS_Config_Page_Size(SYS_Config_Page_Num).A_Label = str
        ' Sizes are stored as whole numbers, so "210.6" becomes 211.
        SYS_Config_Page_Size(SYS_Config_Page_Num).B_Width = CInt(Val(txtSizeWidth.Text))
        SYS_Config_Page_Size(SYS_Config_Page_Num).C_Height = CInt(Val(txtSizeHeight.Text))

        Call Relist_Page_Size()

    End Sub

    Private Sub butMod_Click(sender As Object, e As EventArgs) Handles butMod.Click
        Dim Check_Done As Boolean, str As String

        Dim idx As Integer = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub


        ' Thực hiện kiểm tra xem đã nhập đủ chưa...
        Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then
            Exit Sub
        End If

        ' Thực hiện kiểm tra tên khổ giấy đã tồn tại hay chưa....
        str = txtPageSize.Text

        For n As Integer = 1 To SYS_Config_Page_Num
            ' Skipping the edited slot itself lets a size keep its own name while its width or
            ' height changes.
            If str.Trim = SYS_Config_Page_Size(n).A_Label.Trim And n <> idx Then
                MsgBox("Tên khổ giấy đã tồn tại !", vbInformation + vbOKOnly, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next


        ' Thực hiện cập nhật....
        SYS_Config_Page_Size(idx).A_Label = str
        SYS_Config_Page_Size(idx).B_Width = CInt(Val(txtSizeWidth.Text))
        SYS_Config_Page_Size(idx).C_Height = CInt(Val(txtSizeHeight.Text))

        Call Relist_Page_Size()

    End Sub
End Class
End Namespace
