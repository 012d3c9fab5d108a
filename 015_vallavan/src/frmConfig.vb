''' <summary>
''' Edits five values held in SYS_Config_SAN, persists them through CONFIG_Save, and lets the form
''' be moved by dragging Panel1. butOK_Click and Button2_Click run the same ordered checks. The
''' first failing field shows a message, has its text selected and focused, and the handler exits
''' before anything is written, so the shared config changes only when every field passes. The
''' cancel and close buttons close without touching the config. The drag handlers share three
''' fields: MouseDown captures the starting cursor and form positions, MouseMove offsets the form
''' from them while drag is set, and MouseUp clears it.
''' </summary>
Public Class frmConfig

#Region "DI CHUYEN FORM"

    ''' <summary>
    ''' True between a MouseDown and the next MouseUp on Panel1; MouseMove ignores pointer movement
    ''' otherwise.
    ''' </summary>
    Private drag As Boolean = False
    ''' <summary>
    ''' Screen position of the cursor at MouseDown, the base for measuring how far the pointer has
    ''' moved.
    ''' </summary>
    Private dragCursor As Point
    ''' <summary>
    ''' Form location at MouseDown; each new location is this plus the cursor's movement since then.
    ''' </summary>
    Private dragForm As Point

#End Region 'DI CHUYEN FORM

    ''' <summary>
    ''' Validates the fields in a fixed order and writes them only when all pass. Each test relies
    ''' on OrElse, so CDbl or CInt runs only on text that IsNumeric accepted.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        If Not IsNumeric(txtTextHeight.Text) OrElse CDbl(txtTextHeight.Text) <= 0 Then
            MsgBox("Chiều cao chữ phải > 0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtTextHeight
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        ' Only emptiness is rejected; a symbol of several characters passes and is stored whole.
        If Len(txtASymbol.Text) <= 0 Then
            MsgBox("Ký hiệu phải có 1 ký tự!", MsgBoxStyle.Critical, "Thông báo !")
            With txtASymbol
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        'Chieu dai noi
        If Not IsNumeric(txtChieuDaiNoi.Text) OrElse CDbl(txtChieuDaiNoi.Text) < 0 Then
            MsgBox("Chiều dài nối phải >=0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtChieuDaiNoi
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If

        If Not IsNumeric(txtAo.Text) OrElse CDbl(txtAo.Text) < 0 Then
            MsgBox("Chiều dày lớp bảo vệ phải >=0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtAo
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        ' This test converts with CInt, which rounds halves to even, so 0.4 becomes 0 and is
        ' rejected, while 0.6 becomes 1 and passes.
        If Not IsNumeric(txtKhoang_Cach_Thep_Cau_Tao.Text) OrElse CInt(txtKhoang_Cach_Thep_Cau_Tao.Text) <= 0 Then
            MsgBox("Khoảng các giữa các thanh thép cấu tạo phải >0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtKhoang_Cach_Thep_Cau_Tao
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If


        SYS_Config_SAN.A_TextHeight = CDbl(txtTextHeight.Text)
        SYS_Config_SAN.B_A_Symbol = txtASymbol.Text
        ' The two preceding checks accept fractions through CDbl, but CInt rounds here, so 0.4 is
        ' stored as 0 and 2.5 as 2.
        SYS_Config_SAN.C_Chieu_dai_noi_chong = CInt(txtChieuDaiNoi.Text)
        SYS_Config_SAN.D_Lop_norlazo_ve = CInt(txtAo.Text)
        SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = CInt(txtKhoang_Cach_Thep_Cau_Tao.Text)
        ' Runs after all five assignments, so the save sees the complete new set of values.
        CONFIG_Save()

        Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the same checks, assignments and save as butOK_Click; an edit to one handler must be
    ''' copied to the other to keep both buttons behaving alike.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Not IsNumeric(txtTextHeight.Text) OrElse CDbl(txtTextHeight.Text) <= 0 Then
            MsgBox("Chiều cao chữ phải > 0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtTextHeight
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        If Len(txtASymbol.Text) <= 0 Then
            MsgBox("Ký hiệu phải có 1 ký tự!", MsgBoxStyle.Critical, "Thông báo !")
            With txtASymbol
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        'Chieu dai noi
        If Not IsNumeric(txtChieuDaiNoi.Text) OrElse CDbl(txtChieuDaiNoi.Text) < 0 Then
            MsgBox("Chiều dài nối phải >=0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtChieuDaiNoi
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If

        If Not IsNumeric(txtAo.Text) OrElse CDbl(txtAo.Text) < 0 Then
            MsgBox("Chiều dày lớp bảo vệ phải >=0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtAo
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If
        If Not IsNumeric(txtKhoang_Cach_Thep_Cau_Tao.Text) OrElse CInt(txtKhoang_Cach_Thep_Cau_Tao.Text) <= 0 Then
            MsgBox("Khoảng các giữa các thanh thép cấu tạo phải >0!", MsgBoxStyle.Critical, "Thông báo !")
            With txtKhoang_Cach_Thep_Cau_Tao
                .SelectAll()
                .Focus()
            End With
            Exit Sub
        End If


        SYS_Config_SAN.A_TextHeight = CDbl(txtTextHeight.Text)
        SYS_Config_SAN.B_A_Symbol = txtASymbol.Text
        SYS_Config_SAN.C_Chieu_dai_noi_chong = CInt(txtChieuDaiNoi.Text)
        SYS_Config_SAN.D_Lop_norlazo_ve = CInt(txtAo.Text)
        SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = CInt(txtKhoang_Cach_Thep_Cau_Tao.Text)
        CONFIG_Save()

        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes like butCancel_Click, leaving SYS_Config_SAN as it was.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub
    ''' <summary>
    ''' VirtualScreen spans all monitors, so its Left and Top can be negative when a display sits
    ''' left of or above the primary one.
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim ScreenArea_Width As Integer = SystemInformation.VirtualScreen.Width
        Dim ScreenArea_Height As Integer = SystemInformation.VirtualScreen.Height
        Dim ScreenArea_Left As Integer = SystemInformation.VirtualScreen.Left
        Dim ScreenArea_Top As Integer = SystemInformation.VirtualScreen.Top

        If drag Then
            ' Example: the button went down with the cursor at (100,100) and the form at (50,50).
            ' With the cursor now at (130,120), the offset is (30,20) and the target is (80,70).
            Dim currentScreen As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim pointResult As Point = Point.Add(dragForm, New Size(currentScreen))
            ' Clamp the left and top edges to the virtual screen's origin.
            If pointResult.X < ScreenArea_Left Then
                pointResult.X = ScreenArea_Left
            End If
            If pointResult.Y < ScreenArea_Top Then
                pointResult.Y = ScreenArea_Top
            End If
            ' Keeps the right and bottom edges inside the virtual screen; these run after the left
            ' and top clamps, so a form larger than the screen ends up before the screen's origin.
            If pointResult.X + Me.Width > ScreenArea_Left + ScreenArea_Width Then
                pointResult.X = ScreenArea_Left + ScreenArea_Width - Me.Width
            End If
            If pointResult.Y + Me.Height > ScreenArea_Top + ScreenArea_Height Then
                pointResult.Y = ScreenArea_Top + ScreenArea_Height - Me.Height
            End If

            Me.Location = pointResult
        End If
    End Sub
    ''' <summary>
    ''' Captures the starting positions that MouseMove measures from.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Sets DialogResult to Cancel explicitly, so a caller reading it gets Cancel whatever value it
    ''' held before.
    ''' </summary>
    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
