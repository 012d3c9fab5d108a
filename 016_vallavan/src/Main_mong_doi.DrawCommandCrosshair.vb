Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

#Region "khai norlazo bien toan cuc"

#End Region
    ''' <summary>
    ''' Each run of the command builds a new form, so grid and list state is not kept between runs;
    ''' ShowModalDialog blocks until the form closes.
    ''' </summary>
    <CommandMethod("MOD_VALLAVAN")>
    Public Sub Ve_mong_doi()

        Dim abc As Main_mong_doi
        abc = New Main_mong_doi()
        Application.ShowModalDialog(abc)
        abc.Dispose()

    End Sub
#Region "Lazing"
    Private Sub Main_mong_doi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The list is replaced on every load, so entries from an earlier opening of the form are
        ' dropped.
        SYS_LIST_MOD = New List(Of mod1)
        RestoreFormSetting(Me)
        Khoi_Tao_vallavan()
        ' KeyPreview lets the form's KeyDown see Ctrl+S and Ctrl+O even when a grid cell or text
        ' box has focus.
        Me.KeyPreview = True

    End Sub

    Private Sub ain_MongDon_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The comparison binds tighter than And, so this reads as Control held and the key is S.
        If e.Control And e.KeyCode = Keys.S Then
            ts_Save_Click(sender, e)
        End If
        If e.Control And e.KeyCode = Keys.O Then
            ts_Open_Click(sender, e)
        End If
    End Sub
#End Region

    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        Dim abc = New Active_main()
        ' If the licence check fails, the activation dialog is shown and nothing is drawn.
        If abc.Kiem_Tra_Ban_Quyen99() = False Then

            Application.ShowModalDialog(abc)
            Return
        End If
        Me.Hide()
        VE_MONGDOI()
    End Sub

    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Nếu nút chuột được nhấn, vẽ chữ thập màu đen
        If e.Button = MouseButtons.Left Then
            ' Dragging draws straight onto the control, while plain hovering only requests a
            ' normal repaint.
            DrawCrosshair(e.Location)
        Else
            ' Cập nhật vị trí con trỏ và cập nhật giao diện khi rê chuột
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    Private Sub DrawCrosshair(location As Point)
        ' Drawing through CreateGraphics does not persist; the next repaint of the PictureBox
        ' wipes it.
        Using g As Graphics = PictureBox1.CreateGraphics()
            ' Clearing to white also hides the preview image until the control repaints.
            g.Clear(Color.White) ' Xóa nền trước khi vẽ mới
            ' Each arm is 20 pixels long, so at (100, 50) the horizontal line runs from (80, 50)
            ' to (120, 50).
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y) ' Đường ngang
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20) ' Đường dọc
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra xem con trỏ có nằm trong PictureBox không và cập nhật vị trí con trỏ
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            ' Invalidate only queues a repaint, so the position stored next is already set when
            ' painting runs.
            PictureBox1.Invalidate() ' Gọi mã vẽ lại PictureBox
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

End Class
