''' <summary>
''' The events of 014's Main_Dam_Mat_Cat layout that no copy handles: the form's Load and Closing
''' (as 015's copy), Button7 "Xuất bảng thống kê", Button8 "Open" and Button9 "Save" (the .sxc
''' project file of mdl_new_open_save, as 015's toolstrip), the video link and the borderless
''' form's title panel.
''' </summary>
Partial Public Class Main_Dam_Mat_Cat
    Private currentFilePathNP As String = String.Empty

    Private Sub Main_Dam_Mat_Cat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub
    Private Sub Main_Dam_Mat_Cat_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, "dam_mat_cat")
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Me.Hide()
        XuatThongKe_MC_Dam()
        Me.Close()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim ofd As New OpenFileDialog With {.Filter = "sxCAD files (*.sxc)|*.sxc", .DefaultExt = ".sxc"}
        If ofd.ShowDialog() = DialogResult.OK Then
            currentFilePathNP = ofd.FileName
            OpenFormMBKC(Me, currentFilePathNP)
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        If String.IsNullOrEmpty(currentFilePathNP) Then
            Dim sfd As New SaveFileDialog With {.Filter = "sxCAD files (*.sxc)|*.sxc", .DefaultExt = ".sxc", .AddExtension = True}
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            currentFilePathNP = sfd.FileName
        End If
        SaveFormMBKC(Me, IO.Path.GetFileNameWithoutExtension(currentFilePathNP), currentFilePathNP)
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        OpenBrowser(link_MCD)
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        If drag Then Me.Location = Point.Add(dragForm, New Size(Point.Subtract(Cursor.Position, New Size(dragCursor))))
    End Sub
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub
    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
End Class
