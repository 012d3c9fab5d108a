' Edits a shared, 1-based list of storeys (Data_Story_List, counted by Data_Story_Num) through a
' grid and a set of text boxes. Selecting grid rows loads a storey's values into the boxes, and
' the add, update, height and beam buttons write the boxes back into the list. After any height
' change, each storey's C_Level is rebuilt upward from the first storey, then the grid is redrawn
' from the list. Dragging on Panel1 moves the form within the virtual screen.
Namespace Ve_Cot
Public Class frmStory_Mod
    Private Sub Data1_SelectionChanged(sender As Object, e As EventArgs) Handles Data1.SelectionChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim story_id As Integer
        ' Grid rows are 0-based and the list is 1-based, so row 0 maps to storey 1.
        story_id = Data1.SelectedRows(0).Index + 1 'thanh dong tren datagridview co index bat dau la 0
        If story_id < 1 Or story_id > Data_Story_Num Then Exit Sub
        ' Only storey 1 has a freely entered level, because every later level is recomputed from
        ' the one below it.
        If story_id = 1 Then
            txtLevel.Enabled = True
        Else
            txtLevel.Enabled = False
        End If
        ' With several rows selected the name box is blanked, since one name cannot apply to all
        ' of them; the other boxes show the first selected row.
        If Data1.SelectedRows.Count > 1 Then
            txtStory_Name.Text = ""
        Else
            txtStory_Name.Text = Data_Story_List(story_id).A_Label.Trim()
        End If

        txtHeight.Text = Data_Story_List(story_id).B_Height
        txtLevel.Text = Data_Story_List(story_id).C_Level
        txtHBeams.Text = Data_Story_List(story_id).D_Beam
    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Dim story_name As String

        story_name = Me.txtStory_Name.Text
        If story_name = "" Then
            MsgBox("Tên tầng không được để trống!", vbCritical + vbOKCancel, "Thong norlazo")
            txtStory_Name.Focus()
            Exit Sub
        End If
        ' Names are compared after trimming both sides, so " A1 " counts as a duplicate of "A1".
        For i = 1 To Data_Story_Num
            If Data_Story_List(i).A_Label.Trim() = story_name.Trim() Then
                MsgBox("Tên Mặt bằng đã tồn tại!", vbCritical + vbOKCancel, "Thong norlazo")
                txtStory_Name.SelectAll()
                txtStory_Name.Focus()
                Exit Sub
            End If
        Next
        ' Val reads only the leading number, so text such as "abc" gives 0 and is refused here.
        Dim h As Decimal = Val(Me.txtHeight.Text)
        If h <= 0 Then
            MsgBox("Chiều cao tầng phải >0 !", vbCritical + vbOKCancel, "Thong norlazo")
            txtHeight.SelectAll()
            txtHeight.Focus()
            Exit Sub
        End If

        ' A first storey takes its level as entered; any later one sits its height above the
        ' current top storey.
        Dim z As Decimal = Val(Me.txtLevel.Text)
        ' Heights are divided by 1000 to get level units, so a top level of 3.6 with h = 3300
        ' gives z = 6.9.
        If Data_Story_Num >= 1 Then z = Data_Story_List(Data_Story_Num).C_Level + h / 1000

        Data_Story_Num += 1
        ' ReDim Preserve grows the array by one and keeps the existing storeys before the new one
        ' is filled in.
        ReDim Preserve Data_Story_List(Data_Story_Num)
        Data_Story_List(Data_Story_Num).A_Label = story_name
        Data_Story_List(Data_Story_Num).B_Height = h
        Data_Story_List(Data_Story_Num).C_Level = z
        Data_Story_List(Data_Story_Num).D_Beam = Val(txtHBeams.Text)
        ' Relist rebuilds every row, so the added storey appears at the bottom.
        Relist_Story_Table()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Me.Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim story_id As Integer
        Dim story_name As String
        Dim story_level, story_height As Decimal
        ' A single selected row takes every field from the boxes, and its name is checked against
        ' every other storey. Several selected rows take only height and beam.
        If Me.Data1.SelectedRows.Count = 1 Then
            story_id = Data1.SelectedRows(0).Index + 1 'thanh dong tren datagridview co index bat dau la 0
            story_name = Me.txtStory_Name.Text
            If story_name = "" Then
                MsgBox("Tên Mặt bằng không được để trống!", vbCritical + vbOKCancel, "Thong norlazo")
                txtStory_Name.Focus()
                Exit Sub
            End If
            For i = 1 To Data_Story_Num
                ' The check skips i = story_id, so a storey can keep its own name.
                If Data_Story_List(i).A_Label.Trim() = story_name.Trim() And i <> story_id Then
                    MsgBox("Tên Mặt bằng đã tồn tại!", vbCritical + vbOKCancel, "Thong norlazo")
                    txtStory_Name.SelectAll()
                    txtStory_Name.Focus()
                    Exit Sub
                End If
            Next

            story_height = Val(Me.txtHeight.Text)
            If story_height <= 0 Then
                MsgBox("Chiều cao tầng phải >0 !", vbCritical + vbOKCancel, "Thong norlazo")
                txtHeight.SelectAll()
                txtHeight.Focus()
                Exit Sub
            End If
            story_level = Val(Me.txtLevel.Text)
            Data_Story_List(story_id).A_Label = story_name
            Data_Story_List(story_id).B_Height = story_height
            ' For any storey after the first, this level is overwritten by the recalculation loop
            ' below. Only storey 1 keeps the entered value.
            Data_Story_List(story_id).C_Level = story_level
            Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
        Else
            For Each rowTemp As DataGridViewRow In Me.Data1.SelectedRows
                story_id = rowTemp.Index + 1
                story_level = Val(Me.txtLevel.Text)
                ' Heights below 100 become 4000, so entering 50 stores 4000, while entering 3300
                ' stores 3300.
                Data_Story_List(story_id).B_Height = If(Val(txtHeight.Text) < 100, 4000, Val(txtHeight.Text))
                Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
            Next
        End If

        ' Recalculate C_Level for all stories from the first one
        For i = 2 To Data_Story_Num
            ' The loop runs bottom-up because each level uses the already updated level below it.
            ' With storey 1 at 0 and heights 4000 and 3000 for storeys 2 and 3, the levels become
            ' 4 and 7.
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + (Data_Story_List(i).B_Height / 1000)
        Next

        ' Refill rewrites cell values without clearing the rows, so the current multi-row
        ' selection is not reset by the redraw.
        Refill_Story_Table()

    End Sub

    Private Sub bUpdateHeight_Click(sender As Object, e As EventArgs) Handles bUpdateHeight.Click
        If Me.Data1.SelectedRows.Count = 0 Then Exit Sub

        For Each rowTemp As DataGridViewRow In Me.Data1.SelectedRows
            Dim story_id As Integer = rowTemp.Index + 1
            Dim story_level As Decimal = Val(Me.txtLevel.Text)
            ' Uses the same below-100-becomes-4000 rule as the multi-row update, and changes no
            ' other field.
            Data_Story_List(story_id).B_Height = If(Val(txtHeight.Text) < 100, 4000, Val(txtHeight.Text))
        Next

        ' Recalculate C_Level for all stories from the first one
        For i = 2 To Data_Story_Num
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + (Data_Story_List(i).B_Height / 1000)
        Next

        Refill_Story_Table()
    End Sub
    Private Sub bUpdateBeam_Click(sender As Object, e As EventArgs) Handles bUpdateBeam.Click
        If Me.Data1.SelectedRows.Count = 0 Then Exit Sub

        For Each rowTemp As DataGridViewRow In Me.Data1.SelectedRows
            Dim story_id As Integer = rowTemp.Index + 1
            Dim story_level As Decimal = Val(Me.txtLevel.Text)
            ' Beam values do not feed into levels, so no recalculation follows before the redraw.
            Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
        Next

        Refill_Story_Table()
    End Sub

    Sub Relist_Story_Table(Optional ByVal story_id As Integer = 0)
        ' The current row index is captured before Rows.Clear, because clearing drops the current
        ' cell. It is -1 when nothing is current.
        Dim cur As Integer = If(Data1.CurrentCell IsNot Nothing, Data1.CurrentCell.RowIndex, -1)
        With Data1
            .Rows.Clear()
            .RowCount = Data_Story_Num
            For i As Integer = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim()
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next i
            .ClearSelection()
            ' The saved row is restored only if it still exists. After an add the row count has
            ' grown, so a saved index that was valid before is still valid.
            If cur >= 0 AndAlso cur < Data1.Rows.Count AndAlso Data1.Rows.Count > 0 Then
                Data1.Rows(cur).Selected = True
                Data1.CurrentCell = Data1.Rows(cur).Cells(0)
                Debug.Print("   story_id=" & story_id)
            End If
        End With
    End Sub

    Sub Refill_Story_Table(Optional ByVal story_id As Integer = 0)
        With Data1
            ' Setting RowCount to the storey count adds or removes rows at the end and leaves
            ' existing rows in place.
            .RowCount = Data_Story_Num
            For i As Integer = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim()
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next i
        End With
    End Sub

    Private Sub bApplyStoryDetail_Click(sender As Object, e As EventArgs) Handles bApplyStoryDetail.Click
        ' The model is drawn from the edited list before the form closes.
        Draw_General_Model()
        Me.Close()
    End Sub

    'Move Form
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim screenWidth As Integer = System.Windows.Forms.SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = System.Windows.Forms.SystemInformation.VirtualScreen.Height
        If drag Then
            ' Moves the form by the cursor's change since MouseDown, so the form keeps its offset
            ' from the pointer throughout the drag.
            Dim dif As Point = Point.Subtract(System.Windows.Forms.Cursor.Position, New Size(dragCursor))
            Dim newPos As Point = Point.Add(dragForm, New Size(dif))
            If newPos.X < 0 Then
                newPos.X = 0
            End If
            If newPos.Y < 0 Then
                newPos.Y = 0
            End If
            ' Right and bottom clamps run after the left and top ones. With a 1920-wide screen, an
            ' 800-wide form and newPos.X = 1500, X becomes 1120.
            If newPos.X + Me.Width > screenWidth Then
                newPos.X = screenWidth - Me.Width
            End If
            If newPos.Y + Me.Height > screenHeight Then
                newPos.Y = screenHeight - Me.Height
            End If
            Me.Location = newPos
        End If
    End Sub
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True
        ' The cursor and form positions are saved together so that later moves are measured from
        ' the same starting point.
        dragCursor = System.Windows.Forms.Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub frmStory_Mod_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sets DPI-based scaling when the form loads.
        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        txtHeight.Enabled = True
    End Sub

End Class
End Namespace
