' Dialog for entering drawing values, opened modally by the AutoCAD command VCE_SXCAD. Its draw
' button saves the form's settings and prepares the drawing environment and dimension style. It
' then runs VE_COC only when the Active_main check returns True, and shows an Active_main dialog
' otherwise. PictureBox1 gets a pointer crosshair: the move handler either draws directly or
' stores lastMousePosition and invalidates, and the Paint handler reads that shared field.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors 'doi mau

Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label109 As System.Windows.Forms.Label
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_cao_ma As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_dai_thep_mui As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_so_luoi_thep As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnVe As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_sxCAD As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Written by UpdateCrosshairPosition and read by the Paint handler; its default value (0,0)
    ''' stands for no position recorded yet.
    ''' </summary>
    Private lastMousePosition As Point

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        View_AutoCAD()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each run builds a fresh form, blocks until the form closes, then disposes it, so no entered
    ''' values carry over in fields between runs.
    ''' </summary>
    <CommandMethod("VCE_SXCAD")> _
    Public Sub Ve_coc_ep()
        Dim a As New Main_coc
        Application.ShowModalDialog(a)
        a.Dispose()
    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        'Tạo ini
        RegistryHelper_lanhto.SaveAllSettings("sxCAD\coc_ep", Me)

        Khoi_Tao_Moi_Truong_Do_Hoa()
        Create_Dim_Style_Sub()

        Dim a_Active_main As New Active_main
        Dim tt As Boolean = a_Active_main.Kiem_Tra_Ban_Quyen99
        ' On success the form is hidden while VE_COC runs and closed afterwards, so the message
        ' and the layer colour setup come after the dialog is gone.
        If tt = True Then
            Me.Hide()
            VE_COC()
            Me.Close()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf + "Cảm ơn bạn đã sử dụng sxCAD!")
            SetLayerColor_SETUP()
        Else
            Dim a As New Active_main
            Application.ShowModalDialog(a)
        End If
    End Sub

    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Draws straight onto the control outside Paint, so the next repaint erases it. At (100,60)
    ''' the cross spans x 80 to 120 and y 40 to 80.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        Using g = PictureBox1.CreateGraphics()
            g.Clear(System.Drawing.Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' Outside the client area only the cursor is reset; lastMousePosition keeps the last
        ' position that was inside.
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            PictureBox1.Invalidate()
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' Comparing a Point with Nothing tests against (0,0), so a position exactly at the origin
        ' draws nothing. At (50,30) the horizontal line runs from x -1950 to 2050, well past any
        ' edge of the box.
        If lastMousePosition <> Nothing Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

End Class
