' Lets the user add, modify and delete entries in a shared 1-based page-size table,
' SYS_Config_Page_Size, whose live count is SYS_Config_Page_Num. List row n (0-based) stands for
' table entry n+1, so each handler adds 1 to SelectedIndex, and Relist_Page_Size rebuilds the list
' after every change to keep that mapping. Add and modify first run Check_Null_Value_TextBox, then
' reject a trimmed name already held by another entry, before writing. Edits go straight into the
' shared table; OK calls Config_Save_Page_Size and Cancel calls Config_Load_Page_Size before the
' dialog closes.
Option Explicit On
Namespace Ve_Cot
Public Class frmConfig_PageSize


    ''' <summary>
    ''' Refills the list from entries 1 to SYS_Config_Page_Num in table order with trimmed labels;
    ''' with a count of zero the list stays empty.
    ''' </summary>
    Sub Relist_Page_Size()
        lstPageSize.Items.Clear()
        Dim i As Int32
        For i = 1 To SYS_Config_Page_Num
            lstPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
        Next
    End Sub

    ''' <summary>
    ''' Sets Check_Done True only when the name is non-blank and both sizes pass; on the first
    ''' failure it shows a message, focuses that box and returns False. Sizes go through Val then
    ''' CInt, so "abc" gives 0 and is rejected, "0.4" rounds to 0 and is rejected, and "0.6" rounds
    ''' to 1 and passes.
    ''' </summary>
    Sub Check_Null_Value_TextBox(ByRef Check_Done As Boolean)
        If Me.txtPageSize.Text.Trim = vbNullString Then
            MsgBox("Tên khổ giấy không được để trống !", MsgBoxStyle.Information, "Thông báo!")
            txtPageSize.Focus()
            Check_Done = False
            Exit Sub
        End If
        If CInt(Val(txtSizeWidth.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", MsgBoxStyle.Information, "Thông báo!")
            txtSizeWidth.SelectAll()
            txtSizeWidth.Focus()

            Check_Done = False
            Exit Sub

        End If
        If CInt(Val(txtSizeHeight.Text)) <= 0 Then
            MsgBox("Kích thước khổ giấy cần > 0 !", MsgBoxStyle.Information, "Thông báo!")
            txtSizeHeight.SelectAll()
            txtSizeHeight.Focus()

            Check_Done = False
            Exit Sub

        End If
        Check_Done = True
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' The shared table is saved before the dialog closes with OK.
        Config_Save_Page_Size()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' Cancel runs the load routine instead of the save routine before closing.
        Config_Load_Page_Size()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub lstPageSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPageSize.SelectedIndexChanged
        Dim idx As Int32
        ' SelectedIndex is -1 when nothing is selected, giving 0 and an early exit; this also
        ' happens while Relist clears the list.
        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub
        txtPageSize.Text = SYS_Config_Page_Size(idx).A_Label.Trim
        txtSizeWidth.Text = SYS_Config_Page_Size(idx).B_Width
        txtSizeHeight.Text = SYS_Config_Page_Size(idx).C_Height
    End Sub

    Private Sub butDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDel.Click
        ' Refuses to delete the only remaining entry, so the count never drops below 1 here.
        If SYS_Config_Page_Num = 1 Then
            MsgBox("Cần có tối thiểu 1 khổ giấy !", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If
        Dim idx As Int32
        idx = lstPageSize.SelectedIndex + 1

        If idx < 1 Then Exit Sub
        Dim i As Int32
        ' Shifts later entries down over the deleted one: deleting entry 2 of 4 copies 3 into 2
        ' and 4 into 3, then the count becomes 3 and the old last slot is no longer counted.
        For i = idx To SYS_Config_Page_Num - 1
            SYS_Config_Page_Size(i) = SYS_Config_Page_Size(i + 1)
        Next
        SYS_Config_Page_Num = SYS_Config_Page_Num - 1
        Call Relist_Page_Size()
    End Sub

    Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
        Dim Check_Done As Boolean
        Call Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub

        Dim TenKhoGiay As String
        TenKhoGiay = txtPageSize.Text

        Dim i As Int32
        ' Names are compared after trimming, so " A4" and "A4" count as the same name.
        For i = 1 To SYS_Config_Page_Num
            If TenKhoGiay.Trim = SYS_Config_Page_Size(i).A_Label.Trim Then
                MsgBox("Tên khổ giấy đã tồn tại !", MsgBoxStyle.Information, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next
        SYS_Config_Page_Num = SYS_Config_Page_Num + 1
        ' The new entry goes at index count+1; its label is stored as typed, while display and
        ' comparisons trim it.
        SYS_Config_Page_Size(SYS_Config_Page_Num).A_Label = TenKhoGiay
        SYS_Config_Page_Size(SYS_Config_Page_Num).B_Width = Val(txtSizeWidth.Text)
        SYS_Config_Page_Size(SYS_Config_Page_Num).C_Height = Val(txtSizeHeight.Text)
        Call Relist_Page_Size()
    End Sub

    Private Sub butMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMod.Click
        Dim idx As Int32
        idx = lstPageSize.SelectedIndex + 1
        If idx < 1 Then Exit Sub
        Dim Check_Done As Boolean
        Call Check_Null_Value_TextBox(Check_Done)
        If Check_Done = False Then Exit Sub

        Dim i As Int32
        Dim TenKhoGiay As String
        TenKhoGiay = txtPageSize.Text
        For i = 1 To SYS_Config_Page_Num
            ' Skipping i = idx lets the entry being modified keep its own name.
            If TenKhoGiay.Trim = SYS_Config_Page_Size(i).A_Label.Trim And i <> idx Then
                MsgBox("Tên khổ giấy đã tồn tại !", MsgBoxStyle.Information, "Thông báo!")
                txtPageSize.SelectAll()
                txtPageSize.Focus()
                Exit Sub
            End If
        Next

        ' Overwrites the selected entry in place, so its position in the table and list is kept.
        SYS_Config_Page_Size(idx).A_Label = TenKhoGiay
        SYS_Config_Page_Size(idx).B_Width = Val(txtSizeWidth.Text)
        SYS_Config_Page_Size(idx).C_Height = Val(txtSizeHeight.Text)
        Call Relist_Page_Size()
    End Sub
End Class
End Namespace
