' Lets the user tick the stories that begin each story group, then rebuilds the group start and
' end ranges in shared data and redraws the model. The Panel1 mouse handlers share the drag
' fields: MouseDown records the cursor and form positions, MouseMove shifts the form by the
' cursor's travel, and MouseUp stops dragging.
Namespace Ve_Cot
Public Class frmStory_Group
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If lstStory.CheckedItems.Count = 0 Then Exit Sub
        ' Each checked story starts one group, so the number of checked items sets the group
        ' count.
        Data_Story_Group_Num = lstStory.CheckedItems.Count
        Dim i As Integer
        Dim Num_Story As Integer = lstStory.CheckedItems.Count
        For i = 1 To Num_Story
            ' Checked indices are zero-based and ascending, so adding 1 gives 1-based story
            ' numbers; ticking items 0 and 3 gives starts 1 and 4.
            Data_Story_Group_List(i).A_Story_Start = lstStory.CheckedIndices(i - 1) + 1
        Next

        For i = 1 To Data_Story_Group_Num - 1
            ' A group ends one story before the next group starts, so starts 1 and 4 make group 1
            ' end at 3.
            Data_Story_Group_List(i).B_Story_End = Data_Story_Group_List(i + 1).A_Story_Start - 1
        Next
        ' The last group runs to the final story.
        Data_Story_Group_List(Data_Story_Group_Num).B_Story_End = Data_Story_Num

        Call Draw_General_Model()
        Me.Close()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()

    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

'Di chuyển Form cách 2 :
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim p As Point = Point.Add(dragForm, New Size(dif))
            If (p.X < 0) Then
                p.X = 0
            End If
            If (p.Y < 0) Then
                p.Y = 0
            End If

            ' Keeps the whole form inside the virtual screen's right and bottom edges.
            If (p.X + Width > screenWidth) Then
                p.X = screenWidth - Width
            End If
            If (p.Y + Height > screenHeight) Then
                p.Y = screenHeight - Height
            End If
            Location = p
        End If
    End Sub

    Private Sub frmStory_Group_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True

        dragCursor = Cursor.Position
        dragForm = Location
    End Sub
End Class
End Namespace
