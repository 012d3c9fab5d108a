Namespace Ve_Cot
Public Class ColumnSectionItem

    ''' <summary>
    ''' MinimumHeight starts at 8 until Load replaces it with the font height of tbName.
    ''' </summary>
    Public MinimumHeight = 8
    ''' <summary>
    ''' Column_ID stays -1 until the owner assigns it; it is treated as 1-based, so mouse-down
    ''' selects lstColumn entry Column_ID - 1.
    ''' </summary>
    Public Column_ID = -1

    Private Sub StoryItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MinimumHeight = tbName.Font.Height
        ' Every direct child of tbMain gets the same mouse-down handler, so a click on a child
        ' control acts like a click on the panel.
        For Each ctr As Control In tbMain.Controls
            ' Removing before adding keeps a single subscription per child if Load runs more than
            ' once.
            RemoveHandler ctr.MouseDown, AddressOf Me.tbMain_MouseDown
            AddHandler ctr.MouseDown, AddressOf Me.tbMain_MouseDown
        Next
    End Sub

    Private Sub tbMain_MouseMove(sender As Object, e As MouseEventArgs) Handles tbMain.MouseMove
        ' The label is looked up on every mouse move, so Column_ID must index Data_Column_List
        ' validly by then.
        FRMS.frmMain.lbStatus.Text = "Chỉnh sửa Cột " & Data_Column_List(Column_ID).A_Label.Trim
    End Sub

    Private Sub tbMain_MouseDown(sender As Object, e As MouseEventArgs)
        ' The rest of this method reads the shared SYS_Current_Column_ID, not Column_ID.
        SYS_Current_Column_ID = (Column_ID)
        ' Example: Column_ID 3 selects index 2 in lstColumn.
        FRMS.frmMain.lstColumn.SelectedIndex = (Column_ID) - 1
        ' Any earlier menu is disposed on every press, so each right-click builds a fresh one and
        ' a left-click leaves none.
        If tbMain.ContextMenuStrip IsNot Nothing Then tbMain.ContextMenuStrip.Dispose()
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim mnuMain As New ContextMenuStrip

            Dim mnuNewPlan As New ToolStripMenuItem("Dự án mới")
            AddHandler mnuNewPlan.Click, AddressOf FRMS.frmMain.bNewPlan_Click
            mnuMain.Items.AddRange(New ToolStripItem() {mnuNewPlan})

            ' Story and column items appear only when at least one story exists.
            If Data_Story_Num > 0 Then
                Dim mnuEditTang As New ToolStripMenuItem("Sửa tầng")
                mnuMain.Items.Add(mnuEditTang)
                AddHandler mnuEditTang.Click, AddressOf FRMS.frmMain.bEditStories_Click


                Dim mnuAddColumn As New ToolStripMenuItem("Thêm cột")
                mnuMain.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, mnuAddColumn})
                AddHandler mnuAddColumn.Click, AddressOf FRMS.frmMain.bAddColumn_Click


                If SYS_Current_Column_ID > 0 Then
                    ' Column-specific items need the current ID to be between 1 and
                    ' Data_Column_Num; with -1 the menu stops at the add-column item.
                    If SYS_Current_Column_ID <= Data_Column_Num Then

                        Dim _Column = Data_Column_List(SYS_Current_Column_ID)
                        Dim mnuEditColumn As New ToolStripMenuItem("Sửa cột " & _Column.A_Label.Trim)
                        Dim mnuCopyColumn As New ToolStripMenuItem("Copy cột " & _Column.A_Label.Trim)
                        Dim mnuDeleteColumn As New ToolStripMenuItem("Xóa cột " & _Column.A_Label.Trim) With {.ForeColor = Color.Red}
                        Dim mnuToUp As New ToolStripMenuItem("Di chuyển " & _Column.A_Label.Trim & " sang trái <=")
                        Dim mnuToDown As New ToolStripMenuItem("Di chuyển " & _Column.A_Label.Trim & " sang phải =>")
                        mnuMain.Items.AddRange(New ToolStripItem() {mnuEditColumn, mnuCopyColumn, mnuDeleteColumn, New ToolStripSeparator, mnuToUp, mnuToDown})
                        AddHandler mnuEditColumn.Click, AddressOf FRMS.frmMain.bEditColumn_Click
                        AddHandler mnuCopyColumn.Click, AddressOf FRMS.frmMain.bCopyColumn_Click
                        AddHandler mnuDeleteColumn.Click, AddressOf FRMS.frmMain.bDeleteColumn_Click
                        AddHandler mnuToUp.Click, AddressOf FRMS.frmMain.bToUp_Click
                        AddHandler mnuToDown.Click, AddressOf FRMS.frmMain.bToDown_Click
                    End If

                End If
            End If

            tbMain.ContextMenuStrip = mnuMain
            ' The highlight marks the pressed column until MouseLeave restores the normal color.
            tbMain.BackColor = System.Drawing.SystemColors.Highlight
        Else
            tbMain.ContextMenuStrip = Nothing
            ' Any button other than right opens the column editor directly.
            FRMS.frmMain.EditColumn(SYS_Current_Column_ID)


        End If
    End Sub
    Private Sub tbMain_MouseLeave(sender As Object, e As EventArgs) Handles tbMain.MouseLeave
        ' This fixed dark color undoes the highlight set on right-click.
        Me.tbMain.BackColor = Color.FromArgb(59, 68, 83)
    End Sub
End Class
End Namespace
