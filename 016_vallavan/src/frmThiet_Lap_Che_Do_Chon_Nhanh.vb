''' <summary>
''' Lets the user keep two lists of layer names, one for axis layers and one for border layers, and
''' writes them into a shared layer list when confirmed. Each list is edited through a paired combo
''' box: add appends the combo's value unless it is already listed, modify replaces the selected
''' row, and delete removes the selected row after confirmation. Picking a list row hands that item
''' to Form_Select_Combo_by_Item_SAN together with the matching combo. The save handlers rebuild
''' Data_Section_Layer_List and Data_Section_Layer_Num from both lists, tagging axis names 1 and
''' border names 2, then call Config_Save_Layer_List and close the form.
''' </summary>
Public Class frmThiet_Lap_Che_Do_Chon_Nhanh


    Private Sub lstLAYER_Axis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLAYER_Axis.SelectedIndexChanged
        ' Clearing or rebuilding the list can raise this event with index -1, so the helper is
        ' only called when a real row is selected.
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub

        Form_Select_Combo_by_Item_SAN(cboLAYER_AXIS, lstLAYER_Axis.SelectedItem)
    End Sub

    Private Sub butAXIS_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAXIS_Add.Click
        With cboLAYER_AXIS
            ' The loop runs from 1 and reads index i-1, so an empty list skips the check and the
            ' name is added at once; the combo's typed Text is what gets compared.
            For i = 1 To lstLAYER_Axis.Items.Count
                If (.Text = lstLAYER_Axis.Items(i - 1)) Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Axis.Items.Add(.Text)
        End With
    End Sub

    Private Sub butAXIS_Mod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAXIS_Mod.Click
        'Sua layer
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        ' The row index is kept before the list is cleared below, so the same position can be
        ' reselected afterwards.
        Dim n_Sel As Integer = lstLAYER_Axis.SelectedIndex
        With cboLAYER_AXIS
            ' The replacement comes from SelectedItem, so a name typed but not picked from the
            ' combo leaves the list unchanged.
            If .SelectedIndex < 0 Then Exit Sub
            For i = 0 To lstLAYER_Axis.Items.Count - 1
                ' The row being edited is excluded, so saving it under its current name passes.
                ' For example, with the list A, B, C and row 1 selected, choosing C matches row 2
                ' and is rejected, while choosing B only matches row 1 and goes through.
                If (.SelectedItem = lstLAYER_Axis.Items(i)) And i <> n_Sel Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next

            'Sua
            Dim ar As New ArrayList
            ' Copies every row in order and swaps in the new value at the selected position, so
            ' the list keeps its order and length.
            For i = 0 To lstLAYER_Axis.Items.Count - 1
                If i <> n_Sel Then
                    ar.Add(lstLAYER_Axis.Items(i))
                Else
                    ar.Add(.SelectedItem)
                End If
            Next

            lstLAYER_Axis.Items.Clear()
            For i = 0 To ar.Count - 1
                lstLAYER_Axis.Items.Add(ar(i))
            Next
            ' Setting the index again raises SelectedIndexChanged, which passes the new value back
            ' to the combo helper.
            lstLAYER_Axis.SelectedIndex = n_Sel
        End With
    End Sub

    Private Sub butAXIS_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAXIS_Del.Click
        'Xoa layer
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Dim n_Sel As Integer = lstLAYER_Axis.SelectedIndex
        ' Only Cancel stops the removal. Any other answer deletes the row recorded before the
        ' dialog opened.
        Dim h = MsgBox("Xóa layer đang chọn?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Thông báo")
        If h = vbCancel Then Exit Sub
        lstLAYER_Axis.Items.RemoveAt(n_Sel)
    End Sub

    Private Sub lstLAYER_Border_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLAYER_Border.SelectedIndexChanged
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub

        Form_Select_Combo_by_Item_SAN(cboLAYER_BORDER, lstLAYER_Border.SelectedItem)
    End Sub

    Private Sub butBORDER_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBORDER_Add.Click
        With cboLAYER_BORDER
            For i = 1 To lstLAYER_Border.Items.Count
                ' The border lists compare and add the combo's SelectedItem, whereas the axis add
                ' uses Text.
                If (.SelectedItem = lstLAYER_Border.Items(i - 1)) Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Border.Items.Add(.SelectedItem)
        End With
    End Sub

    Private Sub butBORDER_Mod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBORDER_Mod.Click
        'Sua layer
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim n_Sel As Integer = lstLAYER_Border.SelectedIndex
        ' The border edit uses the combo's Text and has no check on the combo's selection, so a
        ' typed name can replace the row.
        With cboLAYER_BORDER
            For i = 0 To lstLAYER_Border.Items.Count - 1
                If (.Text = lstLAYER_Border.Items(i)) And i <> n_Sel Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next

            'Sua
            Dim ar As New ArrayList
            For i = 0 To lstLAYER_Border.Items.Count - 1
                If i <> n_Sel Then
                    ar.Add(lstLAYER_Border.Items(i))
                Else
                    ar.Add(.Text)
                End If
            Next

            lstLAYER_Border.Items.Clear()
            For i = 0 To ar.Count - 1
                lstLAYER_Border.Items.Add(ar(i))
            Next
            lstLAYER_Border.SelectedIndex = n_Sel
        End With
    End Sub

    Private Sub butBORDER_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBORDER_Del.Click
        'Xoa layer
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim n_Sel As Integer = lstLAYER_Border.SelectedIndex
        Dim h = MsgBox("Xóa layer đang chọn?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Thông báo")
        If h = vbCancel Then Exit Sub
        lstLAYER_Border.Items.RemoveAt(n_Sel)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click

        'Save layer danh so truc dam
        Data_Section_Layer_Num = 0
        ' Resets the shared array to a single slot. Slot 0 is never filled, so entries run from 1
        ' to Data_Section_Layer_Num.
        ReDim Data_Section_Layer_List(0)
        For i = 0 To lstLAYER_Axis.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ' Grows the array by one each time while keeping earlier entries. For example, two
            ' axis names and one border name give slots 1 and 2 with type 1, slot 3 with type 2,
            ' and a count of 3.
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Axis.Items(i)
                .B_Type_ID = 1
            End With
        Next

        'Save layer duong norlazo bien
        For i = 0 To lstLAYER_Border.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Border.Items(i)
                .B_Type_ID = 2
            End With
        Next

        ' Luu du lieu vao cay thu muc
        Config_Save_Layer_List()

        'Dong
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        'Dong
        Me.Close()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        'Dong
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the steps of butOK_Click: it rebuilds the shared list from the axis names and then
    ''' the border names, saves, and closes.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'Save layer danh so truc dam
        Data_Section_Layer_Num = 0
        ReDim Data_Section_Layer_List(0)
        For i = 0 To lstLAYER_Axis.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Axis.Items(i)
                .B_Type_ID = 1
            End With
        Next

        'Save layer duong norlazo bien
        For i = 0 To lstLAYER_Border.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Border.Items(i)
                .B_Type_ID = 2
            End With
        Next

        ' Luu du lieu vao cay thu muc
        Config_Save_Layer_List()

        'Dong
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the axis add: it checks the combo's Text against every row before appending it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Them layer
        With cboLAYER_AXIS
            For i = 1 To lstLAYER_Axis.Items.Count
                If (.Text = lstLAYER_Axis.Items(i - 1)) Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Axis.Items.Add(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Repeats the axis delete, with the same confirmation and removal of the recorded row.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Xoa layer
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Dim n_Sel As Integer = lstLAYER_Axis.SelectedIndex
        Dim h = MsgBox("Xóa layer đang chọn?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Thông báo")
        If h = vbCancel Then Exit Sub
        lstLAYER_Axis.Items.RemoveAt(n_Sel)
    End Sub

    ''' <summary>
    ''' Repeats the border add: it compares and appends the combo's SelectedItem.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'Them layer
        With cboLAYER_BORDER
            For i = 1 To lstLAYER_Border.Items.Count
                If (.SelectedItem = lstLAYER_Border.Items(i - 1)) Then
                    MsgBox("Tên Layer đã tồn tại!", MsgBoxStyle.Information, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Border.Items.Add(.SelectedItem)
        End With
    End Sub

    ''' <summary>
    ''' Repeats the border delete: only Cancel keeps the selected row.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        'Xoa layer
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim n_Sel As Integer = lstLAYER_Border.SelectedIndex
        Dim h = MsgBox("Xóa layer đang chọn?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Thông báo")
        If h = vbCancel Then Exit Sub
        lstLAYER_Border.Items.RemoveAt(n_Sel)
    End Sub

End Class
