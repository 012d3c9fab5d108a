' Provides a dialog for editing a building's story list, kept in the shared 1-based arrays
' Data_Story_List and Data_Story_Num, shown through the Data1 grid. Grid row index plus one gives
' the story number. Add, edit and bulk-update handlers validate the text boxes and write the
' arrays. Where levels are rebuilt, each story above the first gets the level below plus its
' height divided by 1000. The handlers then redraw the grid with Relist_Story_Table or
' Refill_Story_Table. The apply button calls Draw_General_Model and closes the form, and the
' Panel1 mouse handlers let the user drag the window.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Public Class frmStory_Mod
    ''' <summary>
    ''' Drag state shared by the three Panel1 mouse handlers: MouseDown records where the cursor and
    ''' the form started, MouseMove reads them, and MouseUp clears the flag.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Loads the first selected row's story into the text boxes so it can be edited or copied to
    ''' other rows.
    ''' </summary>
    Private Sub Data1_SelectionChanged(sender As Object, e As EventArgs) Handles Data1.SelectionChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim story_id As Integer = Data1.SelectedRows(0).Index + 1
        ' Skips grid rows that have no matching entry in the story arrays.
        If story_id < 1 Or story_id > Data_Story_Num Then Exit Sub
        ' Only story 1's level can be typed, because the edit handler recomputes every higher
        ' level from the stories below it.
        If story_id = 1 Then
            txtLevel.Enabled = True
        Else
            txtLevel.Enabled = False
        End If
        ' With several rows selected the name box is cleared, since a name can't be shared by
        ' several stories; the numeric boxes still show the first selected story.
        txtStory_Name.Text = If(Data1.SelectedRows.Count > 1, "", Data_Story_List(story_id).A_Label.Trim)
        txtHeight.Text = Data_Story_List(story_id).B_Height
        txtLevel.Text = Data_Story_List(story_id).C_Level
        txtHBeams.Text = Data_Story_List(story_id).D_Beam
    End Sub
    ''' <summary>
    ''' Appends a story at the end. Val gives 0 for non-numeric text, so the height check also
    ''' rejects non-numbers. The typed level is stored only for the first story; a later story's
    ''' level is derived from the story below it.
    ''' </summary>
    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Dim story_name As String = txtStory_Name.Text
        If story_name = "" Then
            MsgBox("Tên tầng không được để trống!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
            txtStory_Name.Focus()
            Exit Sub
        End If
        ' Stored labels and the typed name are both compared trimmed.
        For i = 1 To Data_Story_Num
            If Data_Story_List(i).A_Label.Trim = story_name.Trim Then
                MsgBox("Tên Mặt bằng đã tồn tại!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
                txtStory_Name.SelectAll()
                txtStory_Name.Focus()
                Exit Sub
            End If
        Next
        '--kiem tra chieu cao tang
        Dim h_tang As Decimal = Val(txtHeight.Text)
        If h_tang <= 0 Then
            MsgBox("Chiều cao tầng phải >0 !", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
            txtHeight.SelectAll()
            txtHeight.Focus()
            Exit Sub
        End If
        '--kiem tra cao do
        Dim h_cao_do As Decimal = Val(txtLevel.Text)
        ' Example: if the top story has level 3.0 and the new height is 3600, the new level is 3.0
        ' + 3600/1000 = 3.6, and whatever was typed in txtLevel is ignored.
        If Data_Story_Num >= 1 Then h_cao_do = Data_Story_List(Data_Story_Num).C_Level + (h_tang / 1000)
        '--Kiem tra du lieu xong
        '-------- them du lieu
        Data_Story_Num += 1
        ' Grows the array so the new count is a valid index while keeping the existing stories.
        ReDim Preserve Data_Story_List(Data_Story_Num)
        Data_Story_List(Data_Story_Num).A_Label = story_name
        Data_Story_List(Data_Story_Num).B_Height = h_tang
        Data_Story_List(Data_Story_Num).C_Level = h_cao_do
        ' Relist clears and rebuilds the grid, then reselects the row that was current before.
        Relist_Story_Table()
    End Sub
    ''' <summary>
    ''' Applies the text boxes to the selected stories, then recomputes the levels and refreshes the
    ''' grid without clearing it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        If Data1.SelectedRows.Count = 1 Then
            Dim story_id As Integer = Data1.SelectedRows(0).Index + 1
            Dim story_name As String = txtStory_Name.Text
            If story_name = "" Then
                MsgBox("Tên Mặt bằng không được để trống!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
                txtStory_Name.Focus()
                Exit Sub
            End If
            For i = 1 To Data_Story_Num
                ' The story being edited is left out of the duplicate check, so it can keep its
                ' own name.
                If Data_Story_List(i).A_Label.Trim = story_name.Trim And i <> story_id Then
                    MsgBox("Tên Mặt bằng đã tồn tại!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
                    txtStory_Name.SelectAll()
                    txtStory_Name.Focus()
                    Exit Sub
                End If
            Next
            '--kiem tra chieu cao tang
            Dim h_tang As Decimal = Val(txtHeight.Text)
            If h_tang <= 0 Then
                MsgBox("Chiều cao tầng phải >0 !", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Thong norlazo")
                txtHeight.SelectAll()
                txtHeight.Focus()
                Exit Sub
            End If
            '--kiem tra cao do
            Dim h_cao_do As Decimal = Val(txtLevel.Text)
            '--Kiem tra du lieu xong
            '-------- sua du lieu
            Data_Story_List(story_id).A_Label = story_name
            Data_Story_List(story_id).B_Height = h_tang
            ' For any story but the first, this level is overwritten by the recompute loop below.
            Data_Story_List(story_id).C_Level = h_cao_do
            Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
        Else 'Muliline Rows Selected
            ' In a multi-row edit only the height and beam are changed; names and levels stay as
            ' they are.
            For Each row As DataGridViewRow In Data1.SelectedRows
                Dim story_id As Integer = row.Index + 1
                Dim h_cao_do As Decimal = Val(txtLevel.Text)
                '-------- sua du lieu
                Data_Story_List(story_id).B_Height = If(Val(txtHeight.Text) < 100, 4000, Val(txtHeight.Text))
                Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
            Next
        End If
        '--tính lại cao độ
        For i = 2 To Data_Story_Num
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + (Data_Story_List(i).B_Height / 1000)
        Next
        Refill_Story_Table()
    End Sub
    ''' <summary>
    ''' Sets the height of every selected story with the same below-100 substitution as the edit
    ''' handler, then rebuilds the levels so heights and levels stay consistent.
    ''' </summary>
    Private Sub bUpdateHeight_Click(sender As Object, e As EventArgs) Handles bUpdateHeight.Click
        If Data1.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        For Each row As DataGridViewRow In Data1.SelectedRows
            Dim story_id As Integer = row.Index + 1
            Dim h_cao_do As Decimal = Val(txtLevel.Text)
            '-------- sua du lieu
            Data_Story_List(story_id).B_Height = If(Val(txtHeight.Text) < 100, 4000, Val(txtHeight.Text))
        Next
        '--tính lại cao độ
        For i = 2 To Data_Story_Num
            Data_Story_List(i).C_Level = Data_Story_List(i - 1).C_Level + (Data_Story_List(i).B_Height / 1000)
        Next
        Refill_Story_Table()
    End Sub
    ''' <summary>
    ''' Copies the beam value to every selected story. Levels don't depend on it, so nothing is
    ''' recomputed.
    ''' </summary>
    Private Sub bUpdateBeam_Click(sender As Object, e As EventArgs) Handles bUpdateBeam.Click
        If Data1.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        For Each row As DataGridViewRow In Data1.SelectedRows
            Dim story_id As Integer = row.Index + 1
            Dim h_cao_do As Decimal = Val(txtLevel.Text)
            '-------- sua du lieu
            Data_Story_List(story_id).D_Beam = Val(txtHBeams.Text)
        Next
        Refill_Story_Table()
    End Sub
    ''' <summary>
    ''' Clears and rebuilds the grid from the arrays, then reselects the previously current row.
    ''' story_id is only printed to the debug output.
    ''' </summary>
    Public Sub Relist_Story_Table(Optional ByVal story_id As Integer = 0)
        With Data1
            Dim cur_pos As Integer = If(Data1.CurrentCell Is Nothing, -1, Data1.CurrentCell.RowIndex)
            .Rows.Clear()
            .RowCount = Data_Story_Num
            For i = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next
            .ClearSelection()
            'highlight cur_pos
            If cur_pos >= 0 AndAlso cur_pos < Data1.Rows.Count AndAlso Data1.Rows.Count > 0 Then
                Data1.Rows(cur_pos).Selected = True
                Data1.CurrentCell = Data1.Rows(cur_pos).Cells(0)
                Debug.Print("   story_id=" & story_id)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Rewrites cell values in place after resizing the row count, without clearing rows, so the
    ''' user's current selection is kept.
    ''' </summary>
    Public Sub Refill_Story_Table(Optional ByVal story_id As Integer = 0)
        With Data1
            .RowCount = Data_Story_Num
            For i = 1 To Data_Story_Num
                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Data_Story_List(i).A_Label.Trim
                .Item(2, i - 1).Value = Data_Story_List(i).B_Height
                .Item(3, i - 1).Value = Data_Story_List(i).C_Level
                .Item(4, i - 1).Value = Data_Story_List(i).D_Beam
            Next
        End With
    End Sub
    ''' <summary>
    ''' Builds the model from the current story arrays, then closes the dialog.
    ''' </summary>
    Private Sub bApplyStoryDetail_Click(sender As Object, e As EventArgs) Handles bApplyStoryDetail.Click
        Draw_General_Model()
        Me.Close()
    End Sub
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        drag = False
    End Sub
    ''' <summary>
    ''' Moves the form by the cursor's offset since MouseDown, clamped to the virtual screen.
    ''' Example: screen width 1920, form width 400 and a target X of 1700 give X = 1520.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            Dim newLocation = System.Drawing.Point.Subtract(Cursor.Position, New System.Drawing.Size(dragCursor))
            Dim newFormLocation = System.Drawing.Point.Add(dragForm, New System.Drawing.Size(newLocation))
            If (newFormLocation.X < 0) Then
                newFormLocation.X = 0
            End If
            If (newFormLocation.Y < 0) Then
                newFormLocation.Y = 0
            End If
            If (newFormLocation.X + Me.Width) > screenWidth Then
                newFormLocation.X = screenWidth - Me.Width
            End If
            If (newFormLocation.Y + Me.Height) > screenHeight Then
                newFormLocation.Y = screenHeight - Me.Height
            End If
            Me.Location = newFormLocation
        End If
    End Sub
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub frmStory_Mod_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scales the form by DPI, not by font.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        txtHeight.Enabled = True
    End Sub
End Class
End Namespace
