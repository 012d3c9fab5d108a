' Maintains a shared, 1-based list of stories, each with a label, a height, a level and a beam
' value, and shows it in the Data1 grid, where grid row i-1 holds story i. Selecting rows copies a
' story into the text boxes. The add, replace and bulk-update buttons validate those boxes, write
' to the shared list, then recompute every level above story 1 and redraw the grid. The apply
' button hands the list on to Draw_General_Model and closes the form. The Panel1 mouse handlers
' let the form be dragged while keeping it on the virtual screen.
Namespace Ve_Cot
Public Class frmStory_Mod

    ''' <summary>
    ''' Set on mouse down and cleared on mouse up; the two points record where the cursor and the
    ''' form were when the drag began.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point

    ''' <summary>
    ''' When several rows are selected, the name box is blanked so a shared name is not offered,
    ''' while the other boxes show the first entry of SelectedRows. Only story 1 has an editable
    ''' level, because every later level is derived from the story below it.
    ''' </summary>
    Private Sub Data1_SelectionChanged(sender As Object, e As EventArgs) Handles Data1.SelectionChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim rID As Integer = Me.Data1.SelectedRows(0).Index + 1
        If rID < 1 Or rID > Data_Story_Num Then Exit Sub
        If rID = 1 Then
            Me.txtLevel.Enabled = True
        Else
            Me.txtLevel.Enabled = False
        End If
        Me.txtStory_Name.Text = If(Data1.SelectedRows.Count > 1, "", Data_Story_List(rID).A_Label.Trim)
        Me.txtHeight.Text = Data_Story_List(rID).B_Height
        Me.txtLevel.Text = Data_Story_List(rID).C_Level
        Me.txtHBeams.Text = Data_Story_List(rID).D_Beam
    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Dim Name As String = Me.txtStory_Name.Text

        If Name = "" Then
            MsgBox("Tên tầng không được để trống!", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
            Me.txtStory_Name.Focus()
            Exit Sub
        End If
        ' Names are compared after trimming the stored label, so a stored "Tầng 1 " blocks a new
        ' "Tầng 1".
        For i As Integer = 1 To Data_Story_Num
            If Data_Story_List(i).A_Label.Trim() = Name Then
                MsgBox("Tên Mặt bằng đã tồn tại!", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
                txtStory_Name.SelectAll()
                Me.txtStory_Name.Focus()
                Exit Sub
            End If
        Next
        Dim Height As Decimal = Val(Me.txtHeight.Text)
        If Height <= 0 Then
            MsgBox("Chiều cao tầng phải >0 !", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
            Me.txtHeight.SelectAll()
            Me.txtHeight.Focus()
            Exit Sub
        End If

        ' With stories present, the typed level is ignored: a top level of 3.6 and a new height of
        ' 4000 give 3.6 + 4000/1000 = 7.6.
        Dim Level As Decimal = Val(Me.txtLevel.Text)
        If Data_Story_Num >= 1 Then Level = Data_Story_List(Data_Story_Num).C_Level + Height / 1000

        ' The array grows by one and the new story goes last. A first story takes its level from the
        ' box as typed; any later one sits its height above the current top story.
        Data_Story_Num += 1
        ReDim Preserve Data_Story_List(Data_Story_Num)
        Data_Story_List(Data_Story_Num).A_Label = Name
        Data_Story_List(Data_Story_Num).B_Height = Height
        Data_Story_List(Data_Story_Num).C_Level = Level
        ' A beam value below 10, including a blank box that Val reads as 0, falls back to 400.
        Data_Story_List(Data_Story_Num).D_Beam = If(Val(txtHBeams.Text) < 10, 400, Val(txtHBeams.Text))

        ' Relist rebuilds the grid and reselects the row that was current before the rebuild.
        Relist_Story_Table()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        ' A single selected row gets a full replacement with validation, and the story's own index
        ' is skipped in the duplicate-name check so that its unchanged name is accepted.
        If Data1.SelectedRows.Count = 1 Then
            'replace
            Dim rID As Integer = Me.Data1.SelectedRows(0).Index + 1
            Dim Name As String = Me.txtStory_Name.Text
            If Name = "" Then
                MsgBox("Tên Mặt bằng không được để trống!", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
                Me.txtStory_Name.Focus()
                Exit Sub
            End If
            For i As Integer = 1 To Data_Story_Num
                If Data_Story_List(i).A_Label.Trim = Name And i <> rID Then
                    MsgBox("Tên Mặt bằng đã tồn tại!", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
                    Me.txtStory_Name.SelectAll()
                    Me.txtStory_Name.Focus()
                    Exit Sub
                End If
            Next

            Dim Height As Decimal = Val(Me.txtHeight.Text)
            If Height <= 0 Then
                MsgBox("Chiều cao tầng phải >0 !", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Thong norlazo")
                Me.txtHeight.SelectAll()
                Me.txtHeight.Focus()
                Exit Sub
            End If

            ' The typed level only survives for story 1, because the loop below recomputes every
            ' later level.
            Dim Level As Decimal = Val(Me.txtLevel.Text)
            Data_Story_List(rID).A_Label = Name
            Data_Story_List(rID).B_Height = Height
            Data_Story_List(rID).C_Level = Level
            Data_Story_List(rID).D_Beam = If(Val(txtHBeams.Text) < 10, 400, Val(txtHBeams.Text))
        Else
            ' With several rows selected, only height and beam are written, without validation: a
            ' height below 100 becomes 4000 and a beam below 10 becomes 400.
            For Each rID As DataGridViewRow In Me.Data1.SelectedRows
                Dim index As Integer = rID.Index + 1
                Dim Level As Decimal = Val(Me.txtLevel.Text)
                Data_Story_List(index).B_Height = If(Val(Me.txtHeight.Text) < 100, 4000, Val(Me.txtHeight.Text))
                Data_Story_List(index).D_Beam = If(Val(txtHBeams.Text) < 10, 400, Val(txtHBeams.Text))
            Next
        End If

        ' Levels are rebuilt bottom-up from story 1, so a height change at story k shifts every
        ' story above it. For example, story 1 at level 0 and heights of 3500 and 3300 give levels
        ' 3.5 and 6.8.
        For i As Integer = 2 To Data_Story_Num
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + Data_Story_List(i).B_Height / 1000
        Next

        ' Refill rewrites cell values in place without clearing rows, so the current selection
        ' stays as it is.
        Refill_Story_Table()
    End Sub

    ''' <summary>
    ''' Applies the height box to every selected story with the same fallback to 4000, then cascades
    ''' the levels exactly as the replace button does.
    ''' </summary>
    Private Sub bUpdateHeight_Click(sender As Object, e As EventArgs) Handles bUpdateHeight.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        For Each rID As DataGridViewRow In Me.Data1.SelectedRows
            Dim index As Integer = rID.Index + 1
            Dim Level As Decimal = Val(Me.txtLevel.Text)
            Data_Story_List(index).B_Height = If(Val(Me.txtHeight.Text) < 100, 4000, Val(Me.txtHeight.Text))
        Next
        For i As Integer = 2 To Data_Story_Num
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + Data_Story_List(i).B_Height / 1000
        Next
        Refill_Story_Table()
    End Sub

    ''' <summary>
    ''' Only beam values change here, so no level recalculation is needed before the grid is
    ''' refreshed.
    ''' </summary>
    Private Sub bUpdateBeam_Click(sender As Object, e As EventArgs) Handles bUpdateBeam.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        For Each rID As DataGridViewRow In Me.Data1.SelectedRows
            Dim index As Integer = rID.Index + 1
            Dim Level As Decimal = Val(Me.txtLevel.Text)
            Data_Story_List(index).D_Beam = If(Val(txtHBeams.Text) < 10, 400, Val(txtHBeams.Text))
        Next
        Refill_Story_Table()
    End Sub

    Sub Relist_Story_Table(Optional story_id As Integer = 0)
        With Me.Data1
            ' The current row is captured before Rows.Clear resets it, so it can be restored
            ' afterwards if it is still within the new row count.
            Dim rowIndex As Integer = If(Data1.CurrentCell Is Nothing, -1, Data1.CurrentCell.RowIndex)
            .Rows.Clear()
            .RowCount = Data_Story_Num
            For i As Integer = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next
            .ClearSelection()
            If rowIndex >= 0 AndAlso rowIndex < Data1.Rows.Count AndAlso Data1.Rows.Count > 0 Then
                Data1.Rows(rowIndex).Selected = True
                Data1.CurrentCell = Data1.Rows(rowIndex).Cells(0)
                Debug.Print("   story_id=" & story_id)
            End If
        End With
    End Sub

    Sub Refill_Story_Table(Optional story_id As Integer = 0)
        With Me.Data1
            ' Setting RowCount adds or removes rows at the end only, so this refresh relies on the
            ' story count matching the grid's existing rows apart from growth at the end.
            .RowCount = Data_Story_Num
            For i As Integer = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next

        End With
    End Sub

    Private Sub bApplyStoryDetail_Click(sender As Object, e As EventArgs) Handles bApplyStoryDetail.Click
        ' The model is drawn from the shared list before the form closes.
        Call Draw_General_Model()
        Me.Close()
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            ' The new position is the starting form location shifted by how far the cursor has
            ' moved. For example, a form at (100,100) with the cursor moving from (500,300) to
            ' (520,290) goes to (120,90).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(dif))
            If newLocation.X < 0 Then newLocation.X = 0
            If newLocation.Y < 0 Then newLocation.Y = 0
            ' The form is clamped so that its right and bottom edges stay within the virtual
            ' screen's width and height.
            If newLocation.X + Me.Width > screenWidth Then newLocation.X = screenWidth - Me.Width
            If newLocation.Y + Me.Height > screenHeight Then newLocation.Y = screenHeight - Me.Height
            Me.Location = newLocation
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub frmStory_Mod_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtHeight.Enabled = True
    End Sub
End Class
End Namespace
