' Edits two lists of layer names, one for axis layers and one for border layers, taking names from
' the matching combo boxes. Picking a list entry hands it to Form_Select_Combo_by_Item_SAN with
' that list's combo, so the modify buttons act on the row the user picked. Add, modify and delete
' handlers change only the list boxes and refuse duplicate names. On OK, or Button6, both lists
' are copied into the shared Data_Section_Layer_List array and counter, and Config_Save_Layer_List
' is called. The closing buttons leave that shared state untouched.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class frmThiet_Lap_Che_Do_Chon_Nhanh

    Private Sub lstLAYER_Axis_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstLAYER_Axis.SelectedIndexChanged
        ' Clearing or removing items can leave no selection (-1), and there is then nothing to
        ' pass on.
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Call Form_Select_Combo_by_Item_SAN(cboLAYER_AXIS, lstLAYER_Axis.SelectedItem)
    End Sub

    ''' <summary>
    ''' Uses the combo's Text, so a name typed by hand can be added as well as one picked from its
    ''' list. The loop runs from 1 to Count and reads index i-1, so an empty list skips the
    ''' duplicate check and adds straight away.
    ''' </summary>
    Private Sub butAXIS_Add_Click(sender As System.Object, e As System.EventArgs) Handles butAXIS_Add.Click
        With cboLAYER_AXIS
            Dim i As Integer
            For i = 1 To lstLAYER_Axis.Items.Count
                If .Text = lstLAYER_Axis.Items(i - 1) Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Axis.Items.Add(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Needs both a selected list row and a selected combo item, so text typed into the combo
    ''' without picking an entry is ignored here.
    ''' </summary>
    Private Sub butAXIS_Mod_Click(sender As System.Object, e As System.EventArgs) Handles butAXIS_Mod.Click
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Axis.SelectedIndex()
        With cboLAYER_AXIS
            If .SelectedIndex < 0 Then Exit Sub
            Dim i As Integer
            For i = 0 To lstLAYER_Axis.Items.Count - 1
                ' The row being edited is left out of the duplicate test, so choosing its current
                ' name again is accepted.
                If .SelectedItem = lstLAYER_Axis.Items(i) And Not i = index Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            ' Copies every row in order, putting the combo's item in place of the edited one. For
            ' example, with [A, B, C], row 1 selected and D chosen, the list becomes [A, D, C].
            Dim oldData As New ArrayList()
            For i = 0 To lstLAYER_Axis.Items.Count - 1
                If i <> index Then
                    oldData.Add(lstLAYER_Axis.Items(i))
                Else
                    oldData.Add(.SelectedItem)
                End If
            Next
            ' Clearing the list drops the selection, so the edited row is selected again once the
            ' copy is added back.
            lstLAYER_Axis.Items.Clear()
            For i = 0 To oldData.Count - 1
                lstLAYER_Axis.Items.Add(oldData(i))
            Next
            lstLAYER_Axis.SelectedIndex = index
        End With
    End Sub

    ''' <summary>
    ''' Choosing Cancel in the prompt leaves the list unchanged.
    ''' </summary>
    Private Sub butAXIS_Del_Click(sender As System.Object, e As System.EventArgs) Handles butAXIS_Del.Click
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Axis.SelectedIndex()
        If MsgBox("Xóa layer đang chọn?", vbQuestion + vbOKCancel, "Thông báo") = vbCancel Then Exit Sub
        lstLAYER_Axis.Items.RemoveAt(index)

    End Sub

    Private Sub lstLAYER_Border_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstLAYER_Border.SelectedIndexChanged
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Call Form_Select_Combo_by_Item_SAN(cboLAYER_BORDER, lstLAYER_Border.SelectedItem)
    End Sub

    ''' <summary>
    ''' Unlike the axis add, this compares and adds the combo's SelectedItem, not its typed Text.
    ''' </summary>
    Private Sub butBORDER_Add_Click(sender As System.Object, e As System.EventArgs) Handles butBORDER_Add.Click
        With cboLAYER_BORDER
            Dim i As Integer
            For i = 1 To lstLAYER_Border.Items.Count
                If .SelectedItem = lstLAYER_Border.Items(i - 1) Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Border.Items.Add(.SelectedItem)
        End With
    End Sub



    ''' <summary>
    ''' Unlike the axis modify, this uses the combo's Text and does not require a combo selection,
    ''' so a typed name can replace the row.
    ''' </summary>
    Private Sub butBORDER_Mod_Click(sender As System.Object, e As System.EventArgs) Handles butBORDER_Mod.Click
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Border.SelectedIndex()
        With cboLAYER_BORDER
            Dim i As Integer
            For i = 0 To lstLAYER_Border.Items.Count - 1
                If .Text = lstLAYER_Border.Items(i) And Not i = index Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            Dim oldData As New ArrayList()
            For i = 0 To lstLAYER_Border.Items.Count - 1
                If i <> index Then
                    oldData.Add(lstLAYER_Border.Items(i))
                Else
                    oldData.Add(.Text)
                End If
            Next
            lstLAYER_Border.Items.Clear()
            For i = 0 To oldData.Count - 1
                lstLAYER_Border.Items.Add(oldData(i))
            Next
            lstLAYER_Border.SelectedIndex = index
        End With
    End Sub

    Private Sub butBORDER_Del_Click(sender As System.Object, e As System.EventArgs) Handles butBORDER_Del.Click
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Border.SelectedIndex()
        If MsgBox("Xóa layer đang chọn?", vbQuestion + vbOKCancel, "Thông báo") = vbCancel Then Exit Sub
        lstLAYER_Border.Items.RemoveAt(index)
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click
        Data_Section_Layer_Num = 0
        ' Slot 0 is left unused and entries fill indices 1 to Data_Section_Layer_Num. With 2 axis
        ' and 3 border layers, the count ends at 5: indices 1–2 hold type 1 and 3–5 hold type 2.
        ReDim Data_Section_Layer_List(0)
        Dim i As Integer
        For i = 0 To lstLAYER_Axis.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ' The array grows by one element for each name, and Preserve keeps the entries already
            ' written.
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Axis.Items(i)
                ' Type 1 marks a name from the axis list.
                .B_Type_ID = 1
            End With
        Next
        Dim j As Integer
        For j = 0 To lstLAYER_Border.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Border.Items(j)
                ' Type 2 marks a name from the border list. Border entries always come after all
                ' axis entries.
                .B_Type_ID = 2
            End With
        Next

        ' Runs only after both lists have been written into the shared array and counter. The form
        ' then closes.
        Call Config_Save_Layer_List()

        Me.Close()

    End Sub

    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
   
    ''' <summary>
    ''' Closes the form like Cancel and does not rebuild the shared layer list.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same steps as OK: it rebuilds the shared array, axis names first as type 1 and then
    ''' border names as type 2, saves, and closes.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Data_Section_Layer_Num = 0
        ReDim Data_Section_Layer_List(0)
        Dim i As Integer
        For i = 0 To lstLAYER_Axis.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Axis.Items(i)
                .B_Type_ID = 1
            End With
        Next
        Dim j As Integer
        For j = 0 To lstLAYER_Border.Items.Count - 1
            Data_Section_Layer_Num = Data_Section_Layer_Num + 1
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)
            With Data_Section_Layer_List(Data_Section_Layer_Num)
                .A_Label = lstLAYER_Border.Items(j)
                .B_Type_ID = 2
            End With
        Next

        Call Config_Save_Layer_List()

        Me.Close()
    End Sub

 
    ''' <summary>
    ''' Same as the axis add: it checks the combo's Text against existing rows before adding it.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        With cboLAYER_AXIS
            Dim i As Integer
            For i = 1 To lstLAYER_Axis.Items.Count
                If .Text = lstLAYER_Axis.Items(i - 1) Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Axis.Items.Add(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Same as the axis delete, with the same confirmation prompt.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If lstLAYER_Axis.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Axis.SelectedIndex()
        If MsgBox("Xóa layer đang chọn?", vbQuestion + vbOKCancel, "Thông báo") = vbCancel Then Exit Sub
        lstLAYER_Axis.Items.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Same as the border add: it uses the combo's SelectedItem for both the duplicate check and
    ''' the new row.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        With cboLAYER_BORDER
            Dim i As Integer
            For i = 1 To lstLAYER_Border.Items.Count
                If .SelectedItem = lstLAYER_Border.Items(i - 1) Then
                    MsgBox("Tên Layer đã tồn tại!", vbInformation, "Thông báo !")
                    .Focus()
                    Exit Sub
                End If
            Next
            lstLAYER_Border.Items.Add(.SelectedItem)
        End With
    End Sub

    ''' <summary>
    ''' Same as the border delete; Cancel in the prompt keeps the row.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If lstLAYER_Border.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstLAYER_Border.SelectedIndex()
        If MsgBox("Xóa layer đang chọn?", vbQuestion + vbOKCancel, "Thông báo") = vbCancel Then Exit Sub
        lstLAYER_Border.Items.RemoveAt(index)
    End Sub
End Class
