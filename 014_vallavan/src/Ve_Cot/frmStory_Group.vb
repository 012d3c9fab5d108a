' Lets the user check the first story of each story group, then writes start and end ranges into
' the shared Data_Story_Group_List and Data_Story_Group_Num, redraws the model and closes. Three
' mouse handlers share drag state so dragging Panel1 moves the form within the virtual screen.
Imports sxcad.molDraw_Main

Namespace Ve_Cot
Public Class frmStory_Group

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'Xac dinh so luong nhom tang
        If lstStory.CheckedItems.Count = 0 Then Exit Sub
        Data_Story_Group_Num = lstStory.CheckedItems.Count
        ' Each checked 0-based index becomes a 1-based start story, filled from slot 1; checked
        ' indices 0 and 3 give starts 1 and 4.
        For I = 1 To lstStory.CheckedItems.Count
            Data_Story_Group_List(I).A_Story_Start = lstStory.CheckedIndices(I - 1) + 1
        Next I
        ' Each group ends just before the next group's start, and the last group ends at
        ' Data_Story_Num; with starts 1 and 4 and six stories, the ranges are 1–3 and 4–6.
        For I = 1 To Data_Story_Group_Num - 1
            Data_Story_Group_List(I).B_Story_End = Data_Story_Group_List(I + 1).A_Story_Start - 1
        Next I
        Data_Story_Group_List(Data_Story_Group_Num).B_Story_End = Data_Story_Num
        Draw_General_Model()
        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub


    Private Sub Panel1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            ' Cursor movement since MouseDown is added to the form's starting location, then
            ' clamped so the form stays fully on screen.
            Dim currentScreenPos As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newPoint As Point = Point.Add(dragForm, New Size(currentScreenPos))
            If newPoint.X < 0 Then
                newPoint.X = 0
            End If
            If newPoint.Y < 0 Then
                newPoint.Y = 0
            End If
            If (newPoint.X + Me.Width) > screenWidth Then
                newPoint.X = screenWidth - Me.Width
            End If
            If (newPoint.Y + Me.Height) > screenHeight Then
                newPoint.Y = screenHeight - Me.Height
            End If

            Me.Location = newPoint
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub


End Class
End Namespace
