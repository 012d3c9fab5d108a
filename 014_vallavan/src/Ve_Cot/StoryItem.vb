' A control for one story row. It collapses its three table rows as its height shrinks and shows
' the story label in the main status bar on hover. On any mouse press it records its story as the
' current global story, and then either builds a right-click menu or opens the story editing
' dialog. Story_ID must be set by the owner; the default of -1 fails the hover check and the
' menu's range check.
Namespace Ve_Cot
Public Class StoryItem
    Public MinimumHeight = 8
    Public Story_ID = -1

    ''' <summary>
    ''' Resets all three rows to 1, then zeroes rows by height. With a font height of 12, a height
    ''' of 20 (&lt; 24) hides rows 1 and 2, 30 (&lt; 36) hides row 2, and 36 or more shows all
    ''' three.
    ''' </summary>
    Private Sub tbMain_SizeChanged(sender As Object, e As EventArgs) Handles tbMain.SizeChanged
        tbMain.RowStyles(0).Height = 1
        tbMain.RowStyles(1).Height = 1
        tbMain.RowStyles(2).Height = 1

        If tbMain.Height < 2 * tbTang.Font.Height Then
            tbMain.RowStyles(1).Height = 0
            tbMain.RowStyles(2).Height = 0
        ElseIf tbMain.Height < 3 * tbTang.Font.Height Then
            tbMain.RowStyles(2).Height = 0
        End If
    End Sub

    Private Sub StoryItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Ties the minimum height to one line of the label's font.
        MinimumHeight = tbTang.Font.Height

        'Thêm sự kiện cho những control trên
        For Each Ctrl As Control In tbMain.Controls
            ' Removing before adding keeps a repeated Load from attaching the handler twice, so a
            ' press on any child control still reaches tbMain_MouseDown once.
            RemoveHandler Ctrl.MouseDown, AddressOf tbMain_MouseDown
            AddHandler Ctrl.MouseDown, AddressOf tbMain_MouseDown
        Next

    End Sub

    Private Sub tbMain_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tbMain.MouseMove
        Try
            ' The lower bound > 0 skips index 0 and the unset -1; any exception while updating the
            ' status text is ignored.
            If Story_ID > 0 AndAlso Story_ID < Data_Story_List.Length Then
                FRMS.frmMain.lbStatus.Text = "Chỉnh sửa Tầng " & Data_Story_List(Story_ID).A_Label.Trim
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fits the panel's outer size into its client area and keeps its aspect ratio. For size
    ''' 200x100 in client 180x100, the aspects are 2 and 1.8, so the else branch gives height 90 and
    ''' the rectangle (0, 5, 180, 90).
    ''' </summary>
    Private Function ImageArea(pbox As TableLayoutPanel) As Rectangle
        Dim imgSize As Size = pbox.Size
        Dim clientSize As Size = pbox.ClientSize
        Dim imgAspect As Single = 1.0F * imgSize.Width / imgSize.Height
        Dim clientAspect As Single = 1.0F * clientSize.Width / clientSize.Height
        Dim r As Rectangle
        If clientAspect > imgAspect Then
            Dim scaledWidth As Integer = CInt(imgSize.Width * clientSize.Height / imgSize.Height)
            Dim x As Integer = CInt((clientSize.Width - scaledWidth) / 2)
            r = New Rectangle(x, 0, scaledWidth, clientSize.Height)
        Else
            Dim scaledHeight As Integer = CInt(imgSize.Height * clientSize.Width / imgSize.Width)
            Dim y As Integer = CInt((clientSize.Height - scaledHeight) / 2)
            r = New Rectangle(0, y, clientSize.Width, scaledHeight)
        End If

        Return r
    End Function

    ''' <summary>
    ''' Runs for presses on the panel's child controls, wired in Load, and first makes this story
    ''' the current one.
    ''' </summary>
    Private Sub tbMain_MouseDown(sender As Object, e As MouseEventArgs)
        SYS_Current_GStory_ID = Story_ID
        ' The previous menu is disposed on every press, so menus do not pile up.
        If tbMain.ContextMenuStrip IsNot Nothing Then tbMain.ContextMenuStrip.Dispose()

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim menu As New ContextMenuStrip
            Dim ItemNewPlan As New ToolStripMenuItem("Dự án mới")
            AddHandler ItemNewPlan.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            menu.Items.AddRange(New ToolStripItem() {ItemNewPlan})
            If Data_Story_Num > 0 Then
                Dim ItemStory = New ToolStripMenuItem("Sửa tầng")
                menu.Items.Add(ItemStory)
                AddHandler ItemStory.Click, AddressOf FRMS.frmMain.bEditStories_Click

                Dim ItemAdd = New ToolStripMenuItem("Thêm cột")
                menu.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, ItemAdd})
                AddHandler ItemAdd.Click, AddressOf FRMS.frmMain.bAddColumn_Click

                ' Allows IDs from 0 up to Data_Story_Num inclusive before Data_Story_List is
                ' indexed for the label.
                If Data_Story_Num > 0 AndAlso Not Data_Story_List Is Nothing AndAlso SYS_Current_GStory_ID >= 0 AndAlso SYS_Current_GStory_ID <= Data_Story_Num Then
                    Dim ItemAdd_SG = New ToolStripMenuItem("Thêm cột cho tầng " & Data_Story_List(SYS_Current_GStory_ID).A_Label.Trim & "/" & CStr(Data_Story_Num))
                    AddHandler ItemAdd_SG.Click, AddressOf FRMS.frmMain.bLoadPlan_FromId
                    menu.Items.Add(ItemAdd_SG)
                End If

            End If

            ' The highlight stays until MouseLeave restores the normal color.
            tbMain.BackColor = SystemColors.Highlight
            tbMain.ContextMenuStrip = menu
        Else
            tbMain.ContextMenuStrip = Nothing
            ' The story table is relisted with one less than the current ID before the modal
            ' dialog opens.
            FRMS.frmMain.frmStory_Mod.Relist_Story_Table(SYS_Current_GStory_ID - 1)
            FRMS.frmMain.frmStory_Mod.ShowDialog()
        End If

    End Sub

    Private Sub tbMain_MouseLeave(sender As Object, e As EventArgs) Handles tbMain.MouseLeave
        tbMain.BackColor = Color.FromArgb(59, 68, 83)
    End Sub
End Class
End Namespace
