' Tracks the mouse over picModel in two modes: with the left button held, a small black cross is
' drawn straight onto the control; otherwise the position is saved in lastMousePosition and the
' Paint handler draws long white lines through it.
Imports System.Security.AccessControl
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic.CallType
Imports System.Linq

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles picModel.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = picModel.CreateGraphics()
            g.Clear(Color.White)
            ' Each arm reaches 20 pixels from the cursor, so a cursor at (100,50) gives a
            ' horizontal line from x 80 to 120.
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        If picModel.ClientRectangle.Contains(location) Then
            picModel.Cursor = Cursors.Cross
            picModel.Invalidate()
            ' Only points inside the client area are saved, so after the cursor leaves, Paint
            ' keeps drawing at the last inside position.
            lastMousePosition = location
        Else
            picModel.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles picModel.Paint
        ' Point.Empty is (0,0), so a cursor exactly at the top-left corner draws nothing.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

End Class
