' Handles the form's opening and closing, and a crosshair that follows the mouse over picModel. On
' load the form switches to DPI scaling, runs Khoi_Tao_sxcad and restores saved settings. On
' closing it saves them under "MC" and, if lstCOL_col is empty, calls molFile2.Default_Data. A
' plain mouse move stores the pointer in lastMousePosition and invalidates picModel, and the Paint
' handler then draws long white lines through that point. While the left button is held, the move
' handler instead forces a repaint and draws a short black cross at the pointer.
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents So_Luong_Dai As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ts_Open As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Save As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_zalo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_facebook As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_youtube As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_web As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_cad As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_link_video As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ts_New As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ve_nhieu_mong As System.Windows.Forms.Button
    Friend WithEvents btn_XuatMatCat As System.Windows.Forms.Button
    Friend WithEvents btn_vemong As System.Windows.Forms.Button
    Friend WithEvents Ve_mc_nhieu_mong As System.Windows.Forms.Button
    Friend WithEvents btn_del As System.Windows.Forms.Button
    Friend WithEvents btn_3D As System.Windows.Forms.Button
    Friend WithEvents btn_top As System.Windows.Forms.Button
    Friend WithEvents btn_view As System.Windows.Forms.Button
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txtH_Co_cot As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents tCaoDoTN As System.Windows.Forms.TextBox
    Friend WithEvents tCaoDoNen As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents tHtextMB As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents cThepDaiShop As System.Windows.Forms.CheckBox

    Private Sub frmMainPFD_FormClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosing

        Try
            ' Only AutoCAD runtime exceptions are caught and printed here; any other exception
            ' raised while saving propagates out of the closing handler.
            SaveFormSertting(Me, "MC")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Debug.Print(ex.ToString)
        End Try

        ' Runs after the save attempt, so the settings are stored before Default_Data is called
        ' for an empty column list.
        If Me.lstCOL_col.Items.Count = 0 Then molFile2.Default_Data()

    End Sub

    Private Sub frmMainPFD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Kích thước chữ viết gai chân cột to quá.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Khoi_Tao_sxcad runs before RestoreFormSetting, so any restored values are applied after
        ' its setup.
        Khoi_Tao_sxcad()
        RestoreFormSetting(Me)
        ' With KeyPreview on, the form receives key events before the focused control does.
        Me.KeyPreview = True


    End Sub


    Private Sub Picture_2_MouseMove(sender As Object, e As Windows.Forms.MouseEventArgs) Handles picModel.MouseMove
        ' During a left drag lastMousePosition is not updated, so the white lines stay where the
        ' pointer was before the drag began.
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(location As Point)
        ' Graphics from CreateGraphics draws outside the Paint cycle, so this cross is wiped by
        ' the next repaint of picModel.
        Using g As Graphics = picModel.CreateGraphics()
            ' Repaints the picture box first, removing any crosshair drawn earlier while keeping
            ' the model drawing.
            picModel.Refresh() ' Clear old drawings
            ' Draw new crosshair
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            ' Refresh has already run the Paint handler synchronously, so these lines land on top
            ' of the white crosshair. Each arm is 20 pixels, e.g. at (100, 50) this vertical line
            ' runs from y 30 to y 70.
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' Invalidate the area of the PictureBox to update the crosshair
        If picModel.ClientRectangle.Contains(location) Then
            ' The cross cursor is shown only while the pointer is inside the client area.
            picModel.Cursor = Cursors.Cross
            picModel.Invalidate()
            ' Invalidate only queues a repaint, so Paint reads this stored value when it runs
            ' later.
            lastMousePosition = location
        Else
            ' The stored position is left unchanged here, so the white lines stay at the last
            ' point recorded inside the box.
            picModel.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As Windows.Forms.PaintEventArgs) Handles picModel.Paint
        ' Point.Empty is (0, 0), so nothing is drawn before the first recorded move, or when the
        ' last recorded point is exactly the top-left pixel.
        If lastMousePosition <> Point.Empty Then
            ' Redraw the crosshair at the last mouse position
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            ' The 2000-pixel reach gives edge-to-edge lines in any picture box up to 2000 pixels
            ' from the pointer, e.g. at (300, 200) the horizontal line spans x -1700 to 2300.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

End Class
