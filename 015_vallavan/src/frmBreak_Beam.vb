' Hosts a WinForms dialog in AutoCAD that turns the checked axes into a series of offset copies of
' the selection set BB_acSSet. Each copy is passed to BB_Break_Right, BB_Break_Mid or
' BB_Break_Left. Checked list item i always pairs with BB_Axis_Line_List(i + 2), and entry 1 is
' the reference for every offset. Dragging Panel1 moves the form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class frmBreak_Beam
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim Pick_Pnt As Point3d
        Dim P1 As Point3d
        Dim mov As Decimal, movY As Decimal

        ' Returns before hiding the form or prompting, so at least one checked axis is guaranteed
        ' below.
        If Me.lstAxisList.CheckedItems.Count = 0 Then MsgBox("Bạn chưa chọn trục!", MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
        Me.Hide()
        '--------------------------
        Pick_Pnt = Get_Point("Chọn điểm đặt mặt cắt dầm: ")
        ' When SYS_GET_OUT is set after the point prompt, the dialog closes without making any
        ' copy.
        If SYS_GET_OUT = True Then Me.Close() : Exit Sub
        P1 = New Point3d(BB_Axis_Line_List(1).A_X, BB_Axis_Line_List(1).C_Ymax, 0)
        ' Vertical step between stacked copies: axis 1's Y span plus 2000. For example, C_Ymax
        ' 9000 and B_Ymin 1000 give 10000.
        movY = BB_Axis_Line_List(1).C_Ymax - BB_Axis_Line_List(1).B_Ymin + 2000
        '-------------------------
        If Me.lstAxisList.CheckedItems.Count = 1 Then
            Dim Rcd_List As New ArrayList
            BB_Copy_Objects_AndExplode_Steel(BB_acSSet, Rcd_List, P1, Pick_Pnt)
            For i = 0 To Me.lstAxisList.Items.Count - 1
                If Me.lstAxisList.GetItemChecked(i) = True Then
                    BB_Break_Right(Rcd_List, i + 2)
                    Dim Rcd_List1 As New ArrayList
                    ' Target X is the pick X minus this X distance. For example, axis 1 at 0, the
                    ' chosen axis at 6000 and a pick at 50000 give 44000.
                    mov = BB_Axis_Line_List(i + 2).A_X - BB_Axis_Line_List(1).A_X
                    BB_Copy_Objects_AndExplode_Steel(BB_acSSet, Rcd_List1, P1, New Point3d(Pick_Pnt.X - mov, Pick_Pnt.Y - movY, 0))
                    BB_Break_Left(Rcd_List1, i + 2)
                End If
            Next
        Else
            Dim Rcd_List As New ArrayList
            BB_Copy_Objects_AndExplode_Steel(BB_acSSet, Rcd_List, P1, Pick_Pnt)
            Dim Pick1 As Integer, Pick2 As Integer
            ' In this branch two or more items are checked, so Pick1 ends on the first checked
            ' index and Pick2 on the last.
            For Pick1 = 0 To Me.lstAxisList.Items.Count - 1
                If Me.lstAxisList.GetItemChecked(Pick1) = True Then
                    Exit For
                End If
            Next
            For Pick2 = Me.lstAxisList.Items.Count - 1 To 0 Step -1
                If Me.lstAxisList.GetItemChecked(Pick2) = True Then
                    Exit For
                End If
            Next
            BB_Break_Right(Rcd_List, Pick1 + 2)
            ' Each pass finds the next checked index after Pick1, breaks a copy between the two
            ' axes, lowers Pick_Pnt by movY and advances Pick1. With checks at 0, 2 and 5, the
            ' pairs are axes 4 and 7.
            While Pick1 < Pick2
                For i = Pick1 + 1 To Pick2
                    If Me.lstAxisList.GetItemChecked(i) = True Then
                        Dim Rcd_List1 As New ArrayList
                        mov = BB_Axis_Line_List(Pick1 + 2).A_X - BB_Axis_Line_List(1).A_X
                        BB_Copy_Objects_AndExplode_Steel(BB_acSSet, Rcd_List1, P1, New Point3d(Pick_Pnt.X - mov, Pick_Pnt.Y - movY, 0))
                        BB_Break_Mid(Rcd_List1, Pick1 + 2, i + 2)
                        Pick_Pnt = New Point3d(Pick_Pnt.X, Pick_Pnt.Y - movY, 0)
                        Pick1 = i
                        Exit For
                    End If
                Next i
            End While
            ' The final piece sits one movY below the last middle copy and is broken only at the
            ' last checked axis.
            Dim Rcd_List2 As New ArrayList
            mov = BB_Axis_Line_List(Pick2 + 2).A_X - BB_Axis_Line_List(1).A_X
            BB_Copy_Objects_AndExplode_Steel(BB_acSSet, Rcd_List2, P1, New Point3d(Pick_Pnt.X - mov, Pick_Pnt.Y - movY, 0))
            BB_Break_Left(Rcd_List2, Pick2 + 2)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Set on MouseDown with the cursor and form positions captured at the press.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim screenWidth As Integer = SystemInformation _
        .VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation _
        .VirtualScreen.Height

        If drag = True Then
            ' The new location is the form's location at the press plus the cursor movement since
            ' then. It is then clamped so the form stays within the virtual screen's width and
            ' height.
            Dim dif As Point = Point.Subtract(Cursor.Position,
            New Size(dragCursor))
            Dim dragX As Point = Point.Add(dragForm, New Size(dif))

            If dragX.X < 0 Then
                dragX.X = 0
            End If

            If dragX.Y < 0 Then
                dragX.Y = 0
            End If

            If (dragX.X + Me.Width) > screenWidth Then
                dragX.X = screenWidth - Me.Width
            End If

            If (dragX.Y + Me.Height) > screenHeight Then
                dragX.Y = screenHeight - Me.Height
            End If

            Me.Location = dragX
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
End Class
