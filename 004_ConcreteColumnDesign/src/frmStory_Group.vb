''' <summary>
''' Lets the user choose which stories start a story group from a checked list. It then rebuilds the
''' shared group table, redraws the model and closes. The top panel works as a drag handle that
''' keeps the window inside the virtual screen.
''' </summary>
Public Class frmStory_Group

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' With nothing checked, the existing groups are left unchanged.
        If lstStory.CheckedItems.Count = 0 Then Exit Sub
        Data_Story_Group_Num = lstStory.CheckedItems.Count
        For i = 1 To lstStory.CheckedItems.Count
            ' Zero-based checked indices become one-based story numbers, so checking items 0 and 3
            ' gives groups starting at stories 1 and 4.
            Data_Story_Group_List(i).A_Story_Start = lstStory.CheckedIndices(i - 1) + 1
        Next
        ' Each group ends one story before the next one starts: with starts 1 and 4, group 1
        ' covers stories 1–3.
        For i = 1 To Data_Story_Group_Num - 1
            Data_Story_Group_List(i).B_Story_End = Data_Story_Group_List(i + 1).A_Story_Start - 1
        Next
        ' The last group runs up to Data_Story_Num, so with 6 stories group 2 covers 4–6.
        Data_Story_Group_List(Data_Story_Group_Num).B_Story_End = Data_Story_Num
        Draw_General_Model()
        Me.Close()
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


#Region "FORM MOVED"
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag = True Then
            ' The form moves by the cursor's offset since mouse-down, added to where the form was
            ' then.
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(dif))
            If newLocation.X < 0 Then
                newLocation.X = 0
            End If
            If newLocation.Y < 0 Then
                newLocation.Y = 0
            End If
            ' Clamping keeps the whole window inside the virtual screen's width and height.
            If newLocation.X + Me.Width > screenWidth Then
                newLocation.X = screenWidth - Me.Width
            End If
            If newLocation.Y + Me.Height > screenHeight Then
                newLocation.Y = screenHeight - Me.Height
            End If
            Me.Location = newLocation
        End If
    End Sub

    ''' <summary>
    ''' Saves the starting cursor and form positions, and dragging lasts until MouseUp clears the
    ''' flag.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
#End Region

    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
End Class
