' Provides an AutoCAD palette panel for slab reinforcement drawing. Its buttons launch AutoCAD
' commands by queuing command strings. The drawing scale is typed into a text box and stored in a
' global, and the main draw button reads it when it builds the dimension style. Panel1 works as a
' drag handle: MouseDown records the start positions, MouseMove moves the form while the drag flag
' is set, and MouseUp clears the flag.
Imports Autodesk.AutoCAD.ApplicationServices

Public Class ctrMain
    ''' <summary>
    ''' The drag flag and the two Point fields below it are shared by the three Panel1 mouse
    ''' handlers. They hold the cursor and form positions captured when the drag starts.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    ''' <summary>
    ''' Win32 SetFocus, used to give keyboard focus to the AutoCAD main window.
    ''' </summary>
    Private Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr

#Region "Giao diện"
    Private Sub picBarType_Click(sender As Object, e As EventArgs) Handles picBarType.Click
        Dim newPickBarType As frmBarType
        newPickBarType = frmBarType1
        newPickBarType.Left = myPalette.Left
        ' Vertically centres the dialog on picBarType, for example 100 + 50 + 20 + 40/2 - 200/2 =
        ' 90.
        newPickBarType.Top = myPalette.Top + myPalette.grpProperties.Top + picBarType.Top + picBarType.Height / 2 - newPickBarType.Height / 2
        newPickBarType.ShowDialog()
        newPickBarType = Nothing
    End Sub

    Private Sub txtTyLeBanVe_TextChanged(sender As Object, e As EventArgs) Handles txtTyLeBanVe.TextChanged
        ' Val reads only the leading number, so empty or non-numeric text stores 0.
        SYS_Draw_Scale_SAN_SAN = Val(txtTyLeBanVe.Text)
    End Sub

    Private Sub txtL1_TextChanged(sender As Object, e As EventArgs) Handles txtL1.TextChanged
        ' L3 always follows L1, so a manual edit to L3 is overwritten the next time L1 changes.
        txtL3.Text = txtL1.Text
    End Sub
#End Region

#Region "kéo thả Giao diện"
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If (drag) Then
            Dim currCursor As Point = Cursor.Position
            ' Screen coordinates are used because the panel moves under the cursor. For example, a
            ' start cursor of (500,300), a start form position of (200,100) and a cursor now at
            ' (530,290) give a delta of (30,-10) and a location of (230,90).
            Dim deltaCursor As Point = Point.Subtract(currCursor, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(deltaCursor))
            If (newLocation.X < 0) Then newLocation.X = 0
            If (newLocation.Y < 0) Then newLocation.Y = 0
            ' The right and bottom clamps run after the left and top ones, so a form wider than
            ' the screen ends up at a negative X.
            If (newLocation.X + Me.Width > screenWidth) Then newLocation.X = screenWidth - Me.Width
            If (newLocation.Y + Me.Height > screenHeight) Then newLocation.Y = screenHeight - Me.Height

            Me.Location = newLocation
        End If

    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click

    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click

    End Sub
#End Region

#Region "Vẽ thép sàn"
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        With txtBar_Fi
            ' Val catches empty, non-numeric, zero and negative input, and the handler exits
            ' before any drawing setup.
            If Val(.Text) <= 0 Then
                MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
        With txtBar_A
            If Val(.Text) <= 0 Then
                MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

        Call Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        ' When the graphics initialisation sets SYS_GET_OUT_LT, the focus and dimension-style
        ' steps are skipped.
        If SYS_GET_OUT_LT = True Then
        Else
            ' Hands keyboard focus from this panel to the AutoCAD main window before the
            ' dimension-style steps.
            Call SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)

            '  5. Tạo DIMSTYLE cho bản vẽ
            Call Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)

            '  6. Cập nhật chiều cao chữ của style theo chiều cao chữ cơ sở
            Call Update_Dim_Style_Theo_Chieu_Cao_Chu_Co_So()
        End If

        ' tự động gọi lệnh trong AutoCAD
        Call Work_Log_Save()
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter to run the command, and the command is queued, so it
        ' starts only after this handler returns. This line runs whether or not SYS_GET_OUT_LT is
        ' set.
        acDoc.SendStringToExecute("vethepsan_sxcad ", True, False, False)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' This handler and the similar button handlers below each queue one fixed command name,
        ' with a trailing space as Enter, and do no input checks.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("TKS1_SXCAD ", True, False, False)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MCS_SXCAD ", True, False, False)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CLT_SXCAD ", True, False, False)

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("STS_SXCAD ", True, False, False)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CT1_SXCAD ", True, False, False)
    End Sub
#End Region

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CDS_SXCAD ", True, False, False)
    End Sub
End Class
