' Registers an AutoCAD command that shows this form as a modal dialog. Its button runs VE_COC only
' when the Active_main check passes; otherwise it shows that form instead. In the picture box, a
' left-button drag draws a small crosshair directly, while plain movement stores the position and
' invalidates the box so the Paint handler draws long lines through it.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

    <CommandMethod("VCE_VALLAVAN")> Public Sub Ve_coc_ep()


        ' Using disposes the form once the modal dialog returns.
        Using frm_coc As Main_coc = New Main_coc

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_coc)
        End Using

    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click

        Dim quyen As Active_main = New Active_main
        ' When the check fails, the Active_main form is shown and this form stays open.
        If quyen.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(quyen)
        Else

            ' The form is hidden while VE_COC runs, then Close ends the modal dialog.
            Me.Hide()
            VE_COC()
            Me.Close()
            Exit Sub

        End If

    End Sub

    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(location As Point)
        ' Drawing through CreateGraphics is not kept, so the next repaint erases it.
        Using g As Graphics = PictureBox1.CreateGraphics()
            g.Clear(Color.White) ' Optionally clear the background before redrawing
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y) ' Draw horizontal line
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20) ' Draw vertical line
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' Outside the client area the position is not stored, so the last stored lines stay.
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            PictureBox1.Invalidate() ' Request a repaint to call Paint event
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' Point.Empty is (0,0), so a stored position at the top-left corner also skips drawing.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

End Class
