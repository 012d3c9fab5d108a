Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Public Class zCAD_main
    <CommandMethod("VE_ZCAD")> _
    Public Sub zCAD_VECHANCOT()
        Using f1 As New zCAD_main
            With f1
                .ShowDialog()
            End With
        End Using
    End Sub
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    ''' <summary>
    ''' Clicking a frame picture checks its matching radio button.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        hai_cot.Checked = True
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ba_cot.Checked = True
    End Sub

    Private Sub PictureBox3_Click_1(sender As Object, e As EventArgs) Handles PictureBox3.Click
        bon_cot.Checked = True
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        hai_nhip.Checked = True
    End Sub

    Private Sub Pic_chancot_Click(sender As Object, e As EventArgs) Handles Pic_chancot.Click
        ' The window is hidden before the command is queued, so it no longer covers the drawing
        ' while the command runs.
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        ' The trailing space acts as Enter so the command runs. The call only queues the command;
        ' it runs after this handler returns.
        acDoc.SendStringToExecute("VECHANCOT_ZCAD ", True, False, False)
    End Sub

    Private Sub Pic_daucot_Click(sender As Object, e As EventArgs) Handles Pic_daucot.Click
        MsgBox("Đầu cột trái")
    End Sub

    Private Sub Pic_giuadam_Click(sender As Object, e As EventArgs) Handles Pic_giuadam.Click
        MsgBox("Giữa dầm trái")
    End Sub

    Private Sub Pic_dinhdam_Click(sender As Object, e As EventArgs) Handles Pic_dinhdam.Click
        MsgBox("Đỉnh dầm")
    End Sub

    Private Sub Pic_giuadam2_Click(sender As Object, e As EventArgs) Handles Pic_giuadam2.Click
        MsgBox("Giữa dầm phải")
    End Sub

    Private Sub Pic_daucot2_Click(sender As Object, e As EventArgs) Handles Pic_daucot2.Click
        MsgBox("Đầu cột phải")
    End Sub

    Private Sub Pic_chancot2_Click(sender As Object, e As EventArgs) Handles Pic_chancot2.Click
        MsgBox("Chân cột phải")
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim fullWidth As Integer = SystemInformation.VirtualScreen.Right
        Dim fullHeight As Integer = SystemInformation.VirtualScreen.Bottom
        If (drag) Then
            ' Both points are screen coordinates, so the offset stays correct while the panel
            ' moves with the form.
            Dim [dif] As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newForm As Point = Point.Add(dragForm, New Size([dif]))
            If (newForm.X < SystemInformation.VirtualScreen.Left) Then
                newForm.X = SystemInformation.VirtualScreen.Left
            End If
            If (newForm.Y < SystemInformation.VirtualScreen.Top) Then
                newForm.Y = SystemInformation.VirtualScreen.Top
            End If
            ' Keeps the whole form on the virtual screen. For example, a right edge of 1920, a form
            ' width of 916 and X = 1200 give X = 1004.
            If (newForm.X + Me.Width > fullWidth) Then
                newForm.X = (fullWidth - Me.Width)
            End If
            If (newForm.Y + Me.Height > fullHeight) Then
                newForm.Y = (fullHeight - Me.Height)
            End If
            Me.Location = newForm
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Records the cursor and form position at press time; every move is measured from these.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
End Class
