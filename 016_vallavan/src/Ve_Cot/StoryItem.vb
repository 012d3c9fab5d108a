' A panel that represents one story, linked to Data_Story_List through Story_ID. Resizing hides
' the lower rows when there is too little height for text. Loading routes the child controls'
' mouse-down events to one handler. That handler records the story as current, then either builds
' a right-click menu or opens the story edit dialog. Hovering shows the story label in the main
' form's status bar, and leaving restores the panel colour.
Namespace Ve_Cot
Public Class StoryItem
    ''' <summary>
    ''' Story_ID -1 means no story is assigned yet; MinimumHeight is replaced by the font height
    ''' when the control loads.
    ''' </summary>
    Public MinimumHeight = 8, Story_ID = -1
    Private Sub tbMain_SizeChanged(sender As Object,
                                   e As EventArgs) _
        Handles tbMain.SizeChanged

        ' All three rows are reset first, so rows hidden at a smaller size reappear when the panel
        ' grows.
        tbMain.RowStyles(0).Height = 1F
        tbMain.RowStyles(1).Height = 1F
        tbMain.RowStyles(2).Height = 1F

        ' With a font height of 16, a height of 30 hides rows 1 and 2, a height of 40 hides only
        ' row 2, and 48 or more shows all three rows.
        If tbMain.Height < 2 * tbTang.Font.Height Then
            tbMain.RowStyles(1).Height = 0
            tbMain.RowStyles(2).Height = 0
        ElseIf tbMain.Height < 3 * tbTang.Font.Height Then
            tbMain.RowStyles(2).Height = 0
        End If
    End Sub

    Private Sub StoryItem_Load(sender As Object,
                              e As EventArgs) _
        Handles MyBase.Load

        MinimumHeight = tbTang.Font.Height
        For Each C As Control In Me.tbMain.Controls
            ' Removing the handler before adding it keeps a repeated Load from attaching it twice
            ' to the same child.
            RemoveHandler C.MouseDown, AddressOf tbMain_MouseDown
            AddHandler C.MouseDown, AddressOf tbMain_MouseDown
        Next
    End Sub

    Private Sub tbMain_MouseMove(sender As Object,
                                 e As MouseEventArgs) _
        Handles tbMain.MouseMove

        Try
            ' This excludes 0 and the unassigned -1, and stays below the array length; the Catch
            ' discards any error, so the status text is simply left unchanged.
            If Story_ID > 0 AndAlso Story_ID < Data_Story_List.Length Then
                FRMS.frmMain.lbStatus.Text = "Chỉnh sửa Tầng " & Data_Story_List(Story_ID).A_Label.Trim
            End If
        Catch ex As Exception

        End Try
    End Sub
    '============================ Image position ==============================
    Private Function ImageArea(ByVal pbox As TableLayoutPanel) As Rectangle
        Dim img_wid_hgt As Single
        Dim box_wid_hgt As Single
        Dim wid As Integer
        Dim hgt As Integer
        Dim x As Integer
        Dim y As Integer
        Dim box_size As Size = pbox.Size
        Dim box_area As Size = pbox.ClientSize
        ' The outer size and client size give two aspect ratios; the rectangle keeps the outer
        ' ratio and is centred in the client area. With size 100x50 and client 96x46, the client
        ' ratio is larger, so hgt=46, wid=92, x=2, y=0.
        img_wid_hgt = CSng(box_size.Width) / box_size.Height
        box_wid_hgt = CSng(box_area.Width) / box_area.Height
        If box_wid_hgt > img_wid_hgt Then
            ' Fit horizontally.
            hgt = box_area.Height
            wid = box_size.Width * hgt / box_size.Height
            x = (box_area.Width - wid) / 2
            y = 0
        Else
            ' Fit vertically.
            wid = box_area.Width
            hgt = box_size.Height * wid / box_size.Width
            x = 0
            y = (box_area.Height - hgt) / 2
        End If
        Return New Rectangle(x, y, wid, hgt)
    End Function

    Private Sub tbMain_MouseDown(sender As Object, e As MouseEventArgs)
        ' The current story is set before the button is checked, so both the menu items and the
        ' dialog act on this story.
        SYS_Current_GStory_ID = Story_ID
        ' Any previous menu is disposed on every press, and a new one is built only for the right
        ' button.
        If tbMain.ContextMenuStrip IsNot Nothing Then tbMain.ContextMenuStrip.Dispose()
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim Menu As New ContextMenuStrip
            Dim defText = New ToolStripMenuItem("Dự án mới")
            AddHandler defText.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            Menu.Items.AddRange(New ToolStripItem() {defText})
            If Data_Story_Num > 0 Then
                Dim bEditStories = New ToolStripMenuItem("Sửa tầng")
                Menu.Items.Add(bEditStories)
                AddHandler bEditStories.Click, AddressOf FRMS.frmMain.bEditStories_Click

                Dim bAddColumnStory As ToolStripMenuItem = New ToolStripMenuItem("Thêm cột")
                AddHandler bAddColumnStory.Click, AddressOf FRMS.frmMain.bAddColumn_Click
                Menu.Items.AddRange(New ToolStripItem() {New ToolStripSeparator(), bAddColumnStory})

                ' The story-specific item is added only when the story list exists and the current
                ' ID lies between 0 and Data_Story_Num; its label ends with "/" and the story
                ' count.
                If Data_Story_Num <= 0 OrElse Data_Story_List Is Nothing OrElse SYS_Current_GStory_ID < 0 OrElse SYS_Current_GStory_ID > Data_Story_Num Then
                Else
                    Dim bAddColumnStoryID As ToolStripMenuItem = New ToolStripMenuItem("Thêm cột cho tầng " & Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim & "/" & Data_Story_Num)
                    AddHandler bAddColumnStoryID.Click, AddressOf FRMS.frmMain.bLoadPlan_FromId
                    Menu.Items.Add(bAddColumnStoryID)
                End If
            End If
            ' The highlight stays on until MouseLeave resets the fixed background colour.
            tbMain.BackColor = SystemColors.Highlight
            tbMain.ContextMenuStrip = Menu
        Else
            tbMain.ContextMenuStrip = Nothing
            ' The dialog's table is positioned one below Story_ID, so story 3 selects index 2.
            FRMS.frmMain.frmStory_Mod.Relist_Story_Table(SYS_Current_GStory_ID - 1)
            FRMS.frmMain.frmStory_Mod.ShowDialog()
        End If
    End Sub

    Private Sub tbMain_MouseLeave(sender As Object, e As EventArgs) Handles tbMain.MouseLeave
        tbMain.BackColor = Color.FromArgb(59, 68, 83)
    End Sub
End Class
End Namespace
