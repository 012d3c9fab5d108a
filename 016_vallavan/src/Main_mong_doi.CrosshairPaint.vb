' Paints a white crosshair through the last recorded mouse position whenever PictureBox1 repaints,
' skipping it while that position is Point.Empty.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32.Registry
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.Management
Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        If lastMousePosition <> Point.Empty Then
            ' Each arm reaches 2000 pixels past the point, so at (100, 50) the horizontal line
            ' spans x = -1900 to 2100 and the control clips the excess.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)

        End If
    End Sub


End Class
