' A tile for one column on one story. Pressing any child control stores the tile's story and
' column as the current selection in shared variables and selects the column in the main form's
' list. A right press builds a fresh context menu wired to main-form handlers, and other buttons
' open the column details. Short tiles hide their lower rows, hovering shows the column label in
' the status bar, and the press highlight lasts until the mouse leaves.
Imports vallavan.Ve_Cot.molSYS_TYPE
Imports vallavan.Ve_Cot.molSYS_VAR
Namespace Ve_Cot
Public Class ColumnItem
    Public MinimumHeight = 8
    ''' <summary>
    ''' -1 marks a tile not yet bound to a column, and the status-bar update skips such tiles.
    ''' </summary>
    Public Story_ID = -1
    Public Column_ID = -1
    Private Sub tbMain_SizeChanged(sender As Object, e As System.EventArgs) Handles tbMain.SizeChanged
        ' All three rows are reset first, so rows hidden at a smaller size reappear when the tile
        ' grows. With a font height of 15, a height of 25 keeps only the first row, and a height
        ' of 40 hides only the third.
        tbMain.RowStyles(0).Height = 1
        tbMain.RowStyles(1).Height = 1
        tbMain.RowStyles(2).Height = 1

        If tbMain.Height < 2 * tbKT.Font.Height Then
            tbMain.RowStyles(1).Height = 0
            tbMain.RowStyles(2).Height = 0
        ElseIf tbMain.Height < 3 * tbKT.Font.Height Then
            tbMain.RowStyles(2).Height = 0
        End If
    End Sub
    Private Sub StoryItem_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Replaces the initial 8 with the height of one text line.
        MinimumHeight = tbKT.Font.Height
        For Each ctrl As Control In tbMain.Controls
            ' Removing before adding keeps a child from getting the handler twice if Load runs
            ' again.
            RemoveHandler ctrl.MouseDown, AddressOf tbMain_MouseDown

            AddHandler ctrl.MouseDown, AddressOf tbMain_MouseDown
        Next
    End Sub
    Private Sub tbMain_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tbMain.MouseMove
        ' Failures, such as a Column_ID beyond the list, are swallowed so hovering cannot raise.
        Try
            If Column_ID >= 0 AndAlso Data_Column_Num > 0 AndAlso Data_Column_List.Length > 0 Then
                FRMS.frmMain.lbStatus.Text = "Chỉnh sửa Cột " & Data_Column_List(Column_ID).A_Label.Trim
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub tbMain_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        SYS_Current_GStory_ID = Story_ID
        SYS_Current_Column_ID = Column_ID
        ' The list box index is one less than Column_ID, which runs from 1 to Data_Column_Num, as
        ' checked below.
        FRMS.frmMain.lstColumn.SelectedIndex = Column_ID - 1
        ' The previous menu is disposed on every press, so each right press builds a menu from the
        ' current data.
        If tbMain.ContextMenuStrip IsNot Nothing Then tbMain.ContextMenuStrip.Dispose()
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim contMenu = New ContextMenuStrip
            Dim bNewPlan = New ToolStripMenuItem("Dự án mới")


            contMenu.Items.AddRange({bNewPlan})
            AddHandler bNewPlan.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            If Data_Story_Num > 0 Then
                Dim bEditStory = New ToolStripMenuItem("Sửa tầng")
                contMenu.Items.Add(bEditStory)
                AddHandler bEditStory.Click, AddressOf FRMS.frmMain.bEditStories_Click

                Dim bAddColumn = New ToolStripMenuItem("Thêm cột")
                contMenu.Items.AddRange({New ToolStripSeparator, bAddColumn})
                AddHandler bAddColumn.Click, AddressOf FRMS.frmMain.bAddColumn_Click

                ' Column-specific items appear only when the column ID just stored lies within the
                ' loaded columns.
                If SYS_Current_Column_ID > 0 AndAlso SYS_Current_Column_ID <= Data_Column_Num Then
                    Dim COL = Data_Column_List(SYS_Current_Column_ID)

                    Dim bEditColumn = New ToolStripMenuItem("Sửa cột " & COL.A_Label.Trim)
                    Dim bCopyColumn = New ToolStripMenuItem("Copy cột " & COL.A_Label.Trim)
                    Dim bDeleteColumn = New ToolStripMenuItem("Xóa cột " & COL.A_Label.Trim)
                    bDeleteColumn.ForeColor = Color.Red


                    Dim tbDuplicateUp = New ToolStripMenuItem("Di chuyển " & COL.A_Label.Trim & " sang trái <=")
                    Dim tbDuplicateDown = New ToolStripMenuItem("Di chuyển " & COL.A_Label.Trim & " sang phải =>")

                    contMenu.Items.AddRange({bEditColumn, bCopyColumn, bDeleteColumn, New ToolStripSeparator, tbDuplicateUp, tbDuplicateDown})
                    AddHandler bEditColumn.Click, AddressOf FRMS.frmMain.bEditColumn_Click
                    AddHandler bCopyColumn.Click, AddressOf FRMS.frmMain.bCopyColumn_Click
                    AddHandler bDeleteColumn.Click, AddressOf FRMS.frmMain.bDeleteColumn_Click

                    AddHandler tbDuplicateUp.Click, AddressOf FRMS.frmMain.bToUp_Click
                    AddHandler tbDuplicateDown.Click, AddressOf FRMS.frmMain.bToDown_Click

                End If
            End If
            tbMain.ContextMenuStrip = contMenu
            ' The highlight stays until MouseLeave restores the normal color.
            tbMain.BackColor = SystemColors.Highlight

        Else
            tbMain.ContextMenuStrip = Nothing

            FRMS.frmMain.ShowColumnDetail()
        End If
    End Sub

    Private Sub tbMain_MouseLeave(sender As Object, e As System.EventArgs) Handles tbMain.MouseLeave
        tbMain.BackColor = Color.FromArgb(59, 68, 83)
    End Sub

End Class
End Namespace
