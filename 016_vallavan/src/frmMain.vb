' Collects the options for a drawing command (elevation display mode, page size, steel splice
' position and elevation scale), writes them into shared SYS_ variables, and closes with OK or
' Cancel. Form_Control shows or hides option groups according to the display-mode radio buttons,
' and the load handler stacks two of those groups in the same spot. The page-size setup dialog
' reads SYS_Config_Page_Size, which is 1-based, and the combo box is refilled from it afterwards.
' Panel1 acts as a title bar for dragging the form, and the social-link pictures grow while the
' mouse is over them.
Imports Autodesk.AutoCAD.ApplicationServices

Public Class frmMain
    'Code di chuyển Form ngay chồ đâu chuột
    Private drag As Boolean = False
    ''' <summary>
    ''' Screen position of the cursor and of the form when the drag starts, so each move is measured
    ''' from that fixed starting point.
    ''' </summary>
    Private dragCursor As Point
    Private dragForm As Point
    ''' <summary>
    ''' Only radKTH_Nha_Dan is read, so the scale group and the page-size/splice groups are always
    ''' shown as opposites.
    ''' </summary>
    Sub Form_Control()
        If Me.radKTH_Nha_Dan.Checked Then
            grpTiLeVe.Visible = True
            grpPageSize.Visible = False
            grpViTriNoiThep.Visible = False
        Else
            grpTiLeVe.Visible = False
            grpPageSize.Visible = True
            grpViTriNoiThep.Visible = True
        End If
    End Sub

    Private Sub butPageSize_Setup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPageSize_Setup.Click
        Dim frm As New Ve_Cot.frmConfig_PageSize
        With frm
            'Load du lieu
            .lstPageSize.Items.Clear()
            ' Combo item i-1 holds array entry i, so a selected index plus one gives the page ID.
            For i As Integer = 1 To SYS_Config_Page_Num
                .lstPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
            Next i
            'End du lieu
            .lstPageSize.SelectedIndex = 0
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        'Doc la
        cboPageSize.Items.Clear()
        ' The combo box is refilled after the dialog, so it shows SYS_Config_Page_Size as it
        ' stands once the dialog returns.
        For i As Integer = 1 To SYS_Config_Page_Num
            cboPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
        Next
        cboPageSize.SelectedIndex = 0
        'End doc la
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Puts grpTiLeVe over grpPageSize so Form_Control can swap the two in the same place.
        grpTiLeVe.Location = grpPageSize.Location
    End Sub


    ''' <summary>
    ''' CheckedChanged fires for both the radio being cleared and the one being set, so Form_Control
    ''' runs twice per switch with the same result.
    ''' </summary>
    Private Sub radKTH_Nha_Dan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radKTH_Nha_Dan.CheckedChanged
        Form_Control()
    End Sub

    Private Sub radKTH_Thong_Thong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radKTH_Thong_Thong.CheckedChanged
        Form_Control()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ve.Click
        'Kiểm tra bản quyền vallaVan
        Khoi_Tao_sxcad()
        Dim frm As New Active_main
        ' When this returns False, the Active_main form is shown modally inside AutoCAD and none
        ' of the SYS_ values below are written.
        If Not frm.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        Else
            'Nhan nút Vẽ
            SYS_Page_Size_ID = cboPageSize.SelectedIndex + 1

            If radKTH_Thong_Thong.Checked Then
                SYS_Kieu_The_Hien_Mat_Dung = 1
            Else
                SYS_Kieu_The_Hien_Mat_Dung = 2
            End If

            If radVTNT_Giua_Cot.Checked Then
                SYS_Vi_Tri_Noi_Thep = 1
            Else
                SYS_Vi_Tri_Noi_Thep = 2
            End If

            ' Val reads the leading number, so "100mm" gives 100 and "abc" gives 0. The
            ' zero-or-less check applies only in the mode where the scale box is visible.
            SYS_Ti_Le_Mat_Dung = Val(txtTiLeVeMatDung.Text)
            If SYS_Ti_Le_Mat_Dung <= 0 And radKTH_Nha_Dan.Checked Then
                MsgBox("Tỉ lệ vẽ mặt đứng phải > 0", vbInformation, "Thông báo!")
                txtTiLeVeMatDung.SelectAll()
                txtTiLeVeMatDung.Focus()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            ' Offset of the cursor since MouseDown added to the form's start. Pressed at (500,300)
            ' with the form at (100,100), a cursor at (520,290) gives (120,90).
            Dim currentPos As Point = Point.Subtract(Windows.Forms.Cursor.Position, New Size(Me.dragCursor))
            Dim desiredPos As Point = Point.Add(Me.dragForm, New Size(currentPos))

            ' Keeps the form inside the virtual screen. With width 1920 and a form 800 wide, X
            ' 1200 becomes 1120.
            If desiredPos.X < 0 Then
                desiredPos.X = 0
            End If
            If desiredPos.Y < 0 Then
                desiredPos.Y = 0
            End If
            If desiredPos.X + Me.Width > screenWidth Then
                desiredPos.X = screenWidth - Me.Width
            End If
            If desiredPos.Y + Me.Height > screenHeight Then
                desiredPos.Y = screenHeight - Me.Height
            End If

            Me.Location = desiredPos
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        Me.dragCursor = Windows.Forms.Cursor.Position
        Me.dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        ' Closes without setting DialogResult, unlike the OK and Cancel buttons.
        Me.Close()
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/playlist?list=PLexampleplaylist") With {.UseShellExecute = True})
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Each picture passes its own link variable to OpenShell.
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub

    ''' <summary>
    ''' One field is shared by all four pictures. Each MouseEnter overwrites it before enlarging,
    ''' and the matching MouseLeave restores it.
    ''' </summary>
    Private initialSize As Size

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows by 10% to the right and down, since Location stays fixed. For example, 40x40
        ' becomes 44x44.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
End Class
