' A user control that stands for one column, keyed by Column_ID into Data_Column_List, whose
' events drive the main form. Hovering shows the column's label in the status bar. A mouse press
' on a child of tbMain sets the shared SYS_Current_Column_ID and selects the matching lstColumn
' row. A non-right button then opens the column editor, while a right button builds a new context
' menu wired to the main form's handlers.
Option Explicit On
Namespace Ve_Cot
Public Class ColumnSectionItem
    Public MinimumHeight = 8
    Public Column_ID = -1
    Private Sub StoryItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The label font's height replaces the default of 8.
        MinimumHeight = Me.tbName.Font.Height
        Dim ctrl As Control

        ' Presses on child controls go to the same handler as tbMain, and removing the handler
        ' first stops a repeated Load from attaching it twice.
        For Each ctrl In Me.tbMain.Controls
            RemoveHandler ctrl.MouseDown, AddressOf tbMain_MouseDown
            AddHandler ctrl.MouseDown, AddressOf tbMain_MouseDown
        Next

    End Sub


    Private Sub tbMain_MouseMove(sender As Object, e As MouseEventArgs) Handles tbMain.MouseMove
        FRMS.frmMain.lbStatus.Text = "Chỉnh sửa Cột " & Data_Column_List(CInt(Column_ID)).A_Label.Trim
    End Sub
    Private Sub tbMain_MouseDown(sender As Object, e As MouseEventArgs)
        SYS_Current_Column_ID = CInt(Column_ID)
        ' lstColumn is zero-based, so column ID 3 selects row 2.
        FRMS.frmMain.lstColumn.SelectedIndex = CInt(Column_ID - 1)
        ' A menu is built on every right press, so the previous one is disposed first.
        If Me.tbMain.ContextMenuStrip IsNot Nothing Then Me.tbMain.ContextMenuStrip.Dispose()
        If Not e.Button = MouseButtons.Right Then
            Me.tbMain.ContextMenuStrip = Nothing
            FRMS.frmMain.EditColumn(SYS_Current_Column_ID)
            Return
        End If


        Dim cmStorys As New ContextMenuStrip
        Dim tmNewPlan As New ToolStripMenuItem("Dự án mới")
        AddHandler tmNewPlan.Click, AddressOf FRMS.frmMain.bNewPlan_Click
        cmStorys.Items.AddRange(New ToolStripItem() {tmNewPlan})


        ' With no stories, the menu holds only the new-project item.
        If Data_Story_Num > 0 Then


            Dim tmEditStorys As New ToolStripMenuItem("Sửa tầng")
            cmStorys.Items.Add(tmEditStorys)
            AddHandler tmEditStorys.Click, AddressOf FRMS.frmMain.bEditStories_Click

            Dim tmAdd As New ToolStripMenuItem("Thêm cột")
            cmStorys.Items.AddRange(New ToolStripItem() {New ToolStripSeparator, tmAdd})
            AddHandler tmAdd.Click, AddressOf FRMS.frmMain.bAddColumn_Click

            ' Column-specific items appear only when the current ID lies between 1 and
            ' Data_Column_Num.
            If SYS_Current_Column_ID > 0 AndAlso SYS_Current_Column_ID <= Data_Column_Num Then
                Dim _info_ = Data_Column_List(SYS_Current_Column_ID)

                Dim tmEdit As New ToolStripMenuItem("Sửa cột " & _info_.A_Label.Trim)
                Dim tmCopy As New ToolStripMenuItem("Copy cột " & _info_.A_Label.Trim)
                Dim tmDelete As New ToolStripMenuItem("Xóa cột " & _info_.A_Label.Trim)
                tmDelete.ForeColor = Color.Red

                Dim tmUp As New ToolStripMenuItem("Di chuyển " & _info_.A_Label.Trim & " sang trái <=")
                Dim tmDown As New ToolStripMenuItem("Di chuyển " & _info_.A_Label.Trim & " sang phải =>")

                cmStorys.Items.AddRange(New ToolStripItem() {tmEdit, tmCopy, tmDelete, New ToolStripSeparator, tmUp, tmDown})

                AddHandler tmEdit.Click, AddressOf FRMS.frmMain.bEditColumn_Click

                AddHandler tmCopy.Click, AddressOf FRMS.frmMain.bCopyColumn_Click
                AddHandler tmDelete.Click, AddressOf FRMS.frmMain.bDeleteColumn_Click
                AddHandler tmUp.Click, AddressOf FRMS.frmMain.bToUp_Click
                AddHandler tmDown.Click, AddressOf FRMS.frmMain.bToDown_Click

            End If

        End If


        Me.tbMain.ContextMenuStrip = cmStorys
        ' The highlight stays until MouseLeave restores the dark background.
        Me.tbMain.BackColor = SystemColors.Highlight


    End Sub
    Private Sub tbMain_MouseLeave(sender As Object, e As EventArgs) Handles tbMain.MouseLeave
        Me.tbMain.BackColor = Color.FromArgb(59, 68, 83)
    End Sub

End Class
End Namespace
