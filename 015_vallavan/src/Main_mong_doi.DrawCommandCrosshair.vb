' Hosts a Windows Forms dialog that two AutoCAD commands open modally. On load it replaces the
' SYS_LIST_MOD list, restores saved form settings and runs Khoi_Tao_sxcad. Ctrl+S and Ctrl+O are
' routed to the save and open handlers. The output button either shows an Active_main dialog or
' hides this form and calls VE_MONGDOI. PictureBox1 follows the mouse: a left-button drag draws a
' small crosshair at once, while plain movement stores lastMousePosition and leaves the long lines
' to the Paint handler.
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are designer-created controls, and WithEvents is what lets the Handles clauses below
    ''' attach to them, so dropping it detaches those handlers.
    ''' </summary>
    Friend WithEvents Label22 As Label
    Friend WithEvents txt_sl_mong As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents thep_duoi_x As CheckBox
    Friend WithEvents Button3 As Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents btn_Ex_Espro As Button
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents btn_IP_Khoi_luong As Button
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ts_Open As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ts_Save As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsb_zalo As ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents tsb_facebook As ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents tsb_youtube As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tsb_web As ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents TS_sl_excel As ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents lib_list As ListBox
    Friend WithEvents bt_delete_All_file As Button
    Friend WithEvents btn_edit_file As Button
    Friend WithEvents btn_xoa As Button
    Friend WithEvents Label26 As Label
    Friend WithEvents txtName_md As TextBox
    Friend WithEvents btn_Them As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents btn_XuatMatCat As Button
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents Mahieu As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn
    Friend WithEvents ten As DataGridViewTextBoxColumn
    Friend WithEvents sl As DataGridViewTextBoxColumn
    Friend WithEvents Dai As DataGridViewTextBoxColumn
    Friend WithEvents rong As DataGridViewTextBoxColumn
    Friend WithEvents cao As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Both command names run the same method, and Using disposes the form once the modal dialog
    ''' closes.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("MOD_SXCAD")>
    <Autodesk.AutoCAD.Runtime.CommandMethod("MOD_VALLAVAN")>
    Public Sub Ve_mong_doi()

        Using Dialog As New Main_mong_doi()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dialog)
        End Using

    End Sub

    Private Sub Main_mong_doi_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The list is replaced on every load, so earlier entries are not carried into this session
        ' before Khoi_Tao_sxcad runs.
        SYS_LIST_MOD = New List(Of mod1)

        Call RestoreFormSetting(Me)

        Call Khoi_Tao_sxcad()
        ' KeyPreview lets the form's KeyDown see keys before the focused control does, and the
        ' Ctrl+S and Ctrl+O shortcuts below rely on that.
        Me.KeyPreview = True

    End Sub

    Private Sub ain_MongDon_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' = binds tighter than And, so this reads e.Control And (e.KeyCode = Keys.S), and both
        ' parts must be true.
        If e.Control And e.KeyCode = Keys.S Then
            Call ts_Save_Click(sender, e)
        End If

        If e.Control And e.KeyCode = Keys.O Then
            Call ts_Open_Click(sender, e)
        End If

    End Sub


    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click

        Dim Dialog As New Active_main()

        Dim Kiem_Tra_BQ As Boolean = Dialog.Kiem_Tra_Ban_Quyen99()

        ' When Kiem_Tra_Ban_Quyen99 returns False, that Active_main dialog is shown and VE_MONGDOI
        ' is not run.
        If Kiem_Tra_BQ = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dialog)
        Else
            Me.Hide()
            Call VE_MONGDOI()
        End If

    End Sub


    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' While the left button is held, the crosshair is drawn immediately; otherwise only the
        ' cursor and stored position change, and drawing waits for Paint.
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' The drawing goes onto a temporary Graphics, so the marks are not kept and the next repaint
    ''' can cover them. For a point at (100, 50), the horizontal arm runs from x 80 to 120 at y 50.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = PictureBox1.CreateGraphics()
            g.Clear(Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y) ' ngang
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20) ' dọc
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            ' Invalidate only queues a repaint, so the position stored on the next line is already
            ' set when Paint runs.
            PictureBox1.Invalidate()
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' Point.Empty is (0, 0), so nothing is drawn before the first tracked move, and nothing is
        ' drawn for a point exactly at the top-left corner.
        If lastMousePosition <> Point.Empty Then
            ' Each line reaches 2000 pixels past the stored point in both directions.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y) ' ngang
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000) ' dọc
        End If
    End Sub

End Class
